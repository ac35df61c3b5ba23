' Converts a two-view (left and right eye) SSIF video into per-eye or combined 3D output files by
' writing short batch files and running external command line tools one after another. Opening an
' input runs eac3to to build the audio track list and to preset resolution and frame rate. Start
' validates the form, turns the choices into command line strings and passes them to funcWritBat.
' funcWritBat demuxes the input, re-encodes the right eye through named pipes, extracts audio and
' then dispatches to one of five output builders. The steps pass data only through fixed file
' names, and each bat is waited on before the next is written, because most of them reuse the name
' process.bat.
Imports System.IO

Public Class Form1

    ''' <summary>
    ''' Holds whichever bat or tool was started last. Each sequential step overwrites it and waits
    ''' on it before the next Start. During the pipe stage it is the decoder-side pipe bat, which
    ''' runs alongside the other two processes.
    ''' </summary>
    Private proc As System.Diagnostics.Process
    ''' <summary>
    ''' proc1 and proc2 are set only in funcWritBat's pipe stage: proc1 is the encoder-side bat and
    ''' proc2 is ldecodp.exe.
    ''' </summary>
    Private proc1 As System.Diagnostics.Process
    Private proc2 As System.Diagnostics.Process

    ''' <summary>
    ''' Lets the user pick the output path and shows it in Saveloca. validationFunc later reads that
    ''' text back and cuts off its last four characters to get the base name that the builders
    ''' append suffixes to.
    ''' </summary>
    Private Sub btnOutpt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOutpt.Click
        Dim sfileloca1 As String
        SaveFileDialog1.Title = "Save file"
        SaveFileDialog1.Filter = "MKV/AVI Files|*.xxx"

        SaveFileDialog1.ShowDialog()
        sfileloca1 = SaveFileDialog1.FileName

        ' A cancelled dialog returns an empty name, and Saveloca then keeps its previous text.
        If sfileloca1 = "" Then

        Else
            Saveloca.Text = sfileloca1

        End If
        If sfileloca1 = "" Then
            Exit Sub
        End If

    End Sub 'Select output file


    ''' <summary>
    ''' Picks the SSIF input and runs eac3to over it, with the log file as the only result read
    ''' back. The log is parsed into the audio track list and the resolution and frame rate presets.
    ''' The form stays disabled for the run because WaitForExit blocks the UI thread.
    ''' </summary>
    Private Sub btnOpenF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpenF.Click
        Dim filename As String
        Dim logname As String
        Dim sw As StreamWriter
        Dim sr As StreamReader
        Dim sline As String
        ' This log name and eac3bat.bat are relative, so they resolve against the current
        ' directory rather than the application folder used by later steps.
        logname = "sound - Log.txt"


        ' Clearing FileName first makes a cancelled dialog return an empty string instead of the
        ' last choice.
        OpenFileDialog1.FileName = ""
        OpenFileDialog1.Title = "Open file"
        OpenFileDialog1.Filter = "SSIF Files |*.SSIF"

        OpenFileDialog1.ShowDialog()
        filename = OpenFileDialog1.FileName

        ' On cancel the previous input stays in SSIFLoca, and the method returns before the form
        ' is disabled.
        If filename = "" Then

        Else
            SSIFLoca.Text = filename

        End If
        If filename = "" Then
            Exit Sub
        End If

        ' Every exit path below re-enables the form before returning or asking a question.
        Me.Enabled = False
        ' From here a failing statement is skipped and the next one runs, so failures are noticed
        ' through file existence checks rather than exceptions.
        On Error Resume Next
        ' The log is deleted first so that its presence after the run shows that this run of
        ' eac3to produced it.
        If System.IO.File.Exists(logname) = True Then
            System.IO.File.Delete(logname)
        End If 'delete log files

        ' The bat runs eac3to on the input with the argument 99:sound.wav, echoes progress and
        ' deletes itself as its last line.
        sw = File.CreateText("eac3bat.bat")
        sw.WriteLine("@echo off")
        sw.WriteLine("echo Please wait while audio tracks are read")
        ' Both paths pass through funcBatArg, so spaces survive and a % in a name is not expanded.
        ' For example, C:\My 3D\a%b.ssif is written as "C:\My 3D\a%%b.ssif".
        sw.WriteLine(funcBatArg(AppDomain.CurrentDomain.BaseDirectory() & "eac3\eac3to.exe") + " " + funcBatArg(SSIFLoca.Text) + " 99:sound.wav")
        sw.WriteLine("echo complete")
        sw.WriteLine("del eac3bat.bat")
        sw.Close()

        ' A failed CreateText is hidden by On Error Resume Next, so the bat's presence is the only
        ' proof that it was written.
        If My.Computer.FileSystem.FileExists("eac3bat.bat") = False Then
            Me.Enabled = True
            MsgBox("Error - Could not write bat to read audio. Please report", , "Error") : Exit Sub
        End If
        proc = System.Diagnostics.Process.Start("eac3bat.bat")
        proc.WaitForExit()


        ' A missing log is treated as an eac3to failure. The form is re-enabled first so the
        ' question dialog can be used.
        If My.Computer.FileSystem.FileExists(logname) = False Then
            Me.Enabled = True
            If MsgBox("Error - EAC3TO could not read audio. Do you want to re-run to view BAT data? You will need to close the pop up window manually.", MsgBoxStyle.YesNo, "Error") = MsgBoxResult.Yes Then
                ' This is the same bat with pause added before it deletes itself, so the console
                ' stays open to be read. The method then exits without filling the track list.
                sw = File.CreateText("eac3bat.bat")
                sw.WriteLine("@echo off")
                sw.WriteLine("echo Please wait while audio tracks are read")
                sw.WriteLine(funcBatArg(AppDomain.CurrentDomain.BaseDirectory() & "eac3\eac3to.exe") + " " + funcBatArg(SSIFLoca.Text) + " 99:sound.wav")
                sw.WriteLine("pause")
                sw.WriteLine("del eac3bat.bat")
                sw.Close()

                If My.Computer.FileSystem.FileExists("eac3bat.bat") = False Then
                    MsgBox("Error - Could not write bat to read audio. Please report", , "Error") : Exit Sub
                End If
                proc = System.Diagnostics.Process.Start("eac3bat.bat")
                proc.WaitForExit()
                Exit Sub
            Else
                Exit Sub
            End If
        End If

        ' Clearing first keeps a second input from mixing its tracks with those of the first.
        audiotrk.Items.Clear()
        If System.IO.File.Exists(logname) = True Then
            sr = New StreamReader(logname) 'read log file


            ' Peek returns -1 once nothing is left, so every log line is read once.
            While sr.Peek <> -1

                sline = sr.ReadLine

                ' Only lines that start with a digit count as track lines; other log lines are
                ' ignored.
                If IsNumeric(sline.Substring(0, 1)) = True Then
                    ' Track 1 is taken as the video line. Substring(3) drops the "1: " prefix, so
                    ' "1: h264/AVC, 1080p24 /1.001" is shown as "h264/AVC, 1080p24 /1.001".
                    If sline.Substring(0, 2) = "1:" Then
                        Label4.Text = "Video track - " + sline.Substring(3, Len(sline) - 3) + ". Settings optimised."

                        ' 720p60 /1.001 selects HD720 with index 5 (60000/1001), and 1080p24
                        ' /1.001 selects HD1080 with index 0 (24000/1001). These are exactly the
                        ' pairs validationFunc accepts without a warning.
                        If InStr(sline, "720p60 /1.001") > 1 Then
                            resopt02.Checked = True
                            cmbFrmRt.SelectedIndex = 5
                        End If

                        If InStr(sline, "1080p24 /1.001") > 1 Then
                            resopt01.Checked = True
                            cmbFrmRt.SelectedIndex = 0
                        End If
                    End If

                    ' Any numbered line that mentions AC3 or DTS is offered as an audio choice,
                    ' with its leading track number kept for validationFunc to cut out.
                    If InStr(sline, "AC3") > 0 Then
                        audiotrk.Items.Add(sline)
                    End If

                    If InStr(sline, "DTS") > 0 Then
                        audiotrk.Items.Add(sline)
                    End If


                End If

            End While

            sr.Close() 'close log file
        End If

        ' The placeholder starts with "0:" so validationFunc parses track 0, which funcWritBat and
        ' every builder treat as no audio.
        If audiotrk.Items.Count = 0 Then
            audiotrk.Items.Add("0: No audio tracks")
        End If


        ' Selecting the first entry makes sure validationFunc finds a selected item to parse.
        audiotrk.SelectedIndex = 0
        Me.Enabled = True

        ' The log is removed again so the existence check on the next run starts clean.
        If System.IO.File.Exists(logname) = True Then
            System.IO.File.Delete(logname)
        End If 'delete log files

    End Sub 'Select input file

    ''' <summary>
    ''' Wraps a value in double quotes and doubles each % so cmd passes it literally inside a bat
    ''' file. Nothing becomes an empty quoted pair. For example, 50%.ssif becomes "50%%.ssif".
    ''' </summary>
    Private Function funcBatArg(ByVal sarg As String) As String 'Quote a path for use in a bat line
        If sarg Is Nothing Then sarg = ""
        Return Chr(34) & sarg.Replace("%", "%%") & Chr(34)
    End Function

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load 'Form load
        ' Index 0 maps to 24000/1001 in validationFunc, the same rate the HD1080 preset selects.
        cmbFrmRt.SelectedIndex = 0
    End Sub 'Set form defaults

    ''' <summary>
    ''' The whole conversion runs synchronously from here, through validationFunc, funcWritBat and
    ''' one builder, before the click returns.
    ''' </summary>
    Private Sub btnStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStart.Click 'Start conversion
        validationFunc()


    End Sub

    ''' <summary>
    ''' Reads every control and turns the choices into the strings the bats need: input path, output
    ''' base, track number, format code, frame rate, bitrate and size. It asks for confirmation on
    ''' unusual frame rates, then calls funcWritBat. Every earlier Exit Function returns before any
    ''' file is written.
    ''' </summary>
    Private Function validationFunc() As Boolean 'Check entered data

        Dim strtrack As String = ""
        Dim sopenfle As String, soutpfle As String, stempstr As String, s3dfrmat As String, sfrmrate As String, sbitrate As Integer
        Dim sresr As String
        sopenfle = ""
        soutpfle = ""
        stempstr = ""
        s3dfrmat = ""
        sfrmrate = ""
        sbitrate = "0"
        sresr = ""

        sopenfle = SSIFLoca.Text
        ' A leading space in the input box is taken to mean that no file has been chosen.
        If sopenfle.Substring(0, 1) = " " Then
            MsgBox("Please choose an input file", , "Error") : Exit Function
        End If


        soutpfle = Saveloca.Text
        ' Drops the last four characters so builders can append their own suffixes. For example,
        ' D:\v\film.mkv becomes D:\v\film, and later D:\v\film-l.mkv or D:\v\film.mkv.
        soutpfle = soutpfle.Substring(0, Len(soutpfle) - 4)

        If soutpfle.Substring(0, 1) = " " Then
            If MsgBox("No output directory selected, proceed with application root as output directory?", MsgBoxStyle.YesNo, "Error") = MsgBoxResult.Yes Then
                ' An empty base name tells each builder to leave its results in the application
                ' folder.
                soutpfle = ""
            Else
                Exit Function
            End If

        End If


        ' Keeps the text before the first colon. For "3: AC3, 5.1", InStr gives 2, so one
        ' character, "3", is kept; "12: DTS" keeps "12"; the placeholder keeps "0".
        strtrack = InStr(audiotrk.SelectedItem, ":") - 1
        stempstr = audiotrk.SelectedItem
        stempstr = stempstr.Substring(0, strtrack)

        ' The manual bitrate is in megabits and must be numeric, whole and from 1 to 40. The text
        ' is compared with numbers through VB's implicit conversion.
        If bitropt4.Checked Then

            If IsNumeric(manubitr.Text) Then
                If manubitr.Text > 40 Then
                    MsgBox("Please enter a valid bitrate (1-40)", , "Error") : Exit Function
                End If
                If manubitr.Text < 1 Then
                    MsgBox("Please enter a valid bitrate (1-40)", , "Error") : Exit Function
                End If
                If manubitr.Text = "" Then
                    MsgBox("Please enter a valid bitrate (1-40)", , "Error") : Exit Function
                End If
                If InStr(manubitr.Text, ".") > 0 Then
                    MsgBox("Please enter whole numbers only", , "Error") : Exit Function
                End If
            Else
                MsgBox("Please enter a valid bitrate (1-40)", , "Error") : Exit Function
            End If
            ' Appending six zeros turns megabits into bits per second, so 12 becomes 12000000.
            sbitrate = manubitr.Text + "000000"

        End If

        ' The presets give 40, 30, 15 and 25 Mbit/s in the same units. bitropt5, the 25 Mbit/s
        ' preset, also makes the MKV builders keep the left stream without re-encoding it.
        If bitropt1.Checked Then
            sbitrate = "40000000"
        End If

        If bitropt2.Checked Then
            sbitrate = "30000000"
        End If

        If bitropt3.Checked Then
            sbitrate = "15000000"
        End If

        If bitropt5.Checked Then
            sbitrate = "25000000"
        End If


        ' Combo index to rate string, used by both ffmpeg -r and mkvmerge fps: 0 is 24000/1001, 1
        ' is 24, 2 is 25, 3 is 30000/1001, 4 is 30 and 5 is 60000/1001.
        If cmbFrmRt.SelectedIndex = 0 Then
            sfrmrate = "24000/1001"
        End If

        If cmbFrmRt.SelectedIndex = 1 Then
            sfrmrate = "24"
        End If

        If cmbFrmRt.SelectedIndex = 2 Then
            sfrmrate = "25"
        End If

        If cmbFrmRt.SelectedIndex = 3 Then
            sfrmrate = "30000/1001"
        End If

        If cmbFrmRt.SelectedIndex = 4 Then
            sfrmrate = "30"
        End If

        If cmbFrmRt.SelectedIndex = 5 Then
            sfrmrate = "60000/1001"
        End If

        ' The format radios map to the codes funcWritBat dispatches on: fMKV, fAVI, mSBS, hSBS and
        ' hovu.
        If formopt1.Checked Then
            s3dfrmat = "fMKV"
        End If

        If formopt2.Checked Then
            s3dfrmat = "fAVI"
        End If

        If formopt3.Checked Then
            s3dfrmat = "mSBS"
        End If

        If formopt4.Checked Then
            s3dfrmat = "hSBS"
        End If

        If formopt5.Checked Then
            s3dfrmat = "hovu"
        End If
        ' Any rate other than the one expected for the chosen resolution needs a Yes to continue;
        ' a No stops before anything runs.
        If resopt01.Checked = True And cmbFrmRt.SelectedIndex <> 0 Then

            If MsgBox("HD1080 content usually has a frame rate of 24000/1001. You have selected " + sfrmrate + " fps. Selecting the wrong frame rate will result in audio sync issues. Are you sure this is correct?", MsgBoxStyle.YesNo, "Frame Rate") = MsgBoxResult.No Then
                Exit Function
            End If

        End If

        If resopt02.Checked = True And cmbFrmRt.SelectedIndex <> 5 Then

            If MsgBox("HD720 content usually has a frame rate of 60000/1001. You have selected " + sfrmrate + " fps. Selecting the wrong frame rate will result in audio sync issues. Are you sure this is correct?", MsgBoxStyle.YesNo, "Frame Rate") = MsgBoxResult.No Then
                Exit Function
            End If

        End If

        ' hd1080 and hd720 are ffmpeg size names (1920x1080 and 1280x720) and are passed as the -s
        ' value.
        If resopt01.Checked = True Then
            sresr = "hd1080"
        End If

        If resopt02.Checked = True Then
            sresr = "hd720"
        End If


        ' CInt turns the cut-out track text into the number that selects the eac3to track; 0 means
        ' no audio.
        funcWritBat(CInt(stempstr), sopenfle, soutpfle, s3dfrmat, sfrmrate, sbitrate, sresr)


    End Function 'Check entered values and start conversion

    ''' <summary>
    ''' Typing a bitrate switches to the manual option, so validationFunc checks and uses the typed
    ''' value.
    ''' </summary>
    Private Sub manubitr_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles manubitr.TextChanged
        bitropt4.Checked = True
    End Sub 'Autoselect manual bitrate radial

    ''' <summary>
    ''' Runs the shared stages in a fixed order, each through a freshly written bat: clear old
    ''' files, demux, name the two eye streams, encode the right eye through named pipes, extract
    ''' audio, then hand off to a builder. Each stage checks for its output file and stops with a
    ''' message if it is missing. Later stages can therefore assume that left.h264, right_f.h264 and
    ''' the sound file exist.
    ''' </summary>
    Private Function funcWritBat(audiocnum As Integer, sopenfle As String, soutpfle As String, s3dfrmat As String, sfrmrate As String, sbitrate As String, sreslin As String) As Boolean
        Dim resname As String
        resname = ""
        Dim sw As StreamWriter
        Dim largestsize As Long
        Dim largestname As String
        largestsize = 0
        largestname = ""
        On Error Resume Next
        ' Deletes intermediates from earlier runs by extension, which the later wildcard steps
        ' (largest .sup, ren *.264) would otherwise pick up. It also removes every .txt, .mkv and
        ' .avi there.
        sw = File.CreateText(AppDomain.CurrentDomain.BaseDirectory() & "process.bat")
        sw.WriteLine("@echo off")
        sw.WriteLine("echo Clearing previous runs")
        sw.WriteLine("del *.h264")
        sw.WriteLine("del *.264")
        sw.WriteLine("del *.avi")
        sw.WriteLine("del *.txt")
        sw.WriteLine("del *.wav")
        sw.WriteLine("del *.mp3")
        sw.WriteLine("del *.ac3")
        sw.WriteLine("del *.sup")
        sw.WriteLine("del *.mkv")
        sw.WriteLine("del *.dat")
        sw.WriteLine("del *.avs")
        sw.WriteLine("echo Complete")
        sw.WriteLine("del process.bat")
        sw.Close()

        If My.Computer.FileSystem.FileExists(AppDomain.CurrentDomain.BaseDirectory() & "process.bat") = False Then
            MsgBox("Error - Tidy up bat could not be written. Please report", , "Error") : Exit Function
        End If
        proc = System.Diagnostics.Process.Start(AppDomain.CurrentDomain.BaseDirectory() & "process.bat")
        proc.WaitForExit()


        ' playlist.dat holds a single line, the input path, and is passed to tsdemux with -s.
        sw = File.CreateText("playlist.dat")
        sw.WriteLine(sopenfle)
        sw.Close()

        If My.Computer.FileSystem.FileExists("playlist.dat") = False Then
            MsgBox("Error - playlist.dat could not be written. Please report", , "Error") : Exit Function
        End If

        ' This is the demux bat. The files it leaves are what the following name-based steps look
        ' for.
        sw = File.CreateText(AppDomain.CurrentDomain.BaseDirectory() & "process.bat")
        sw.WriteLine("@echo off")
        sw.WriteLine("tsdemux -s playlist.dat -u")
        sw.WriteLine("echo Complete")
        sw.WriteLine("del process.bat")
        sw.Close()

        If My.Computer.FileSystem.FileExists(AppDomain.CurrentDomain.BaseDirectory() & "process.bat") = False Then
            MsgBox("Error - Demux bat could not be written. Please report", , "Error") : Exit Function
        End If

        proc = System.Diagnostics.Process.Start(AppDomain.CurrentDomain.BaseDirectory() & "process.bat")
        proc.WaitForExit()

        System.Threading.Thread.Sleep(1000)

        ' Only files with the .sup extension in the application folder are candidates for the
        ' right eye.
        Dim di As New IO.DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory())
        Dim aryFi As IO.FileInfo() = di.GetFiles("*.sup")
        Dim fi As IO.FileInfo

        ' The largest .sup file left by tsdemux is taken as the right eye stream. The comparison
        ' is strict and starts from zero, so an empty file is never picked and on equal sizes the
        ' first one listed wins. With no .sup file largestname stays empty and the check below
        ' reports the missing right.h264.
        For Each fi In aryFi
            If fi.Length > largestsize Then
                largestsize = fi.Length
                largestname = fi.Name
            End If
        Next fi

        ' The chosen file is renamed in place to right.h264. With no candidate, the empty name
        ' fails FileExists and nothing is renamed.
        If My.Computer.FileSystem.FileExists(largestname) = True Then
            My.Computer.FileSystem.RenameFile(largestname, "right.h264")
        End If
        If My.Computer.FileSystem.FileExists("right.h264") = False Then
            ' On Yes the demux reruns in a bat that pauses so its console can be read. The
            ' conversion stops either way.
            If MsgBox("Error - right.h264 does not exist. Do you want to re-run to view BAT data? You will need to close the pop up windows manually.", MsgBoxStyle.YesNo, "Error") = MsgBoxResult.Yes Then
                sw = File.CreateText(AppDomain.CurrentDomain.BaseDirectory() & "process.bat")
                sw.WriteLine("@echo off")
                sw.WriteLine("tsdemux -s playlist.dat -u")
                sw.WriteLine("pause")
                sw.WriteLine("del process.bat")
                sw.Close()

                If My.Computer.FileSystem.FileExists(AppDomain.CurrentDomain.BaseDirectory() & "process.bat") = False Then
                    MsgBox("Error - Demux bat could not be written. Please report", , "Error") : Exit Function
                End If

                proc = System.Diagnostics.Process.Start(AppDomain.CurrentDomain.BaseDirectory() & "process.bat")
                proc.WaitForExit()
                Exit Function
            Else
                Exit Function

            End If


        End If

        ' ren *.264 left.h264 gives the left name to the file with the .264 extension, and the
        ' remaining demux leftovers are deleted.
        sw = File.CreateText(AppDomain.CurrentDomain.BaseDirectory() & "process.bat")
        sw.WriteLine("@echo off")
        sw.WriteLine("ren *.264 left.h264")
        sw.WriteLine("del *.wav")
        sw.WriteLine("del *.sup")
        sw.WriteLine("del *.yuv")
        sw.WriteLine("del process.bat")
        sw.Close()

        If My.Computer.FileSystem.FileExists(AppDomain.CurrentDomain.BaseDirectory() & "process.bat") = False Then
            MsgBox("Error - File ID bat could not be written. Please report", , "Error") : Exit Function
        End If

        proc = System.Diagnostics.Process.Start(AppDomain.CurrentDomain.BaseDirectory() & "process.bat")
        proc.WaitForExit()


        ' right.h264 was already checked above, so only the left stream is verified here.
        If My.Computer.FileSystem.FileExists("left.h264") = False Then
            MsgBox("Error - left.h264 does not exist. Please report", , "Error") : Exit Function
        End If


        ' Each pipe bat is a single NamedPipe.exe call with no self-delete line, because its
        ' console is closed from here after the encoder finishes.
        sw = File.CreateText(AppDomain.CurrentDomain.BaseDirectory() & "process.bat")
        sw.WriteLine("NamedPipe.exe \\.\pipe\test_dec0.yuv dummy1.exe")
        sw.Close()

        sw = File.CreateText(AppDomain.CurrentDomain.BaseDirectory() & "process1.bat")
        ' The encoder reads raw yuv420p frames from standard input at the sreslin size and writes
        ' right_f.h264, with -b and -bt both set to sbitrate. With HD1080 and the 30 Mbit/s preset
        ' this gives -s hd1080 and -b 30000000 -bt 30000000. A line is appended to comp.txt once
        ' ffmpeg returns.
        sw.WriteLine("NamedPipe.exe \\.\pipe\test_dec1.yuv ffmpeg.exe   -s " + sreslin + " -f rawvideo -pix_fmt yuv420p -i - -vcodec libx264 -b " + sbitrate + " -bt " + sbitrate + " right_f.h264")
        sw.WriteLine("echo comp >> comp.txt")
        sw.Close()


        ' The two pipe bats are started without waiting and before ldecodp.exe. The decoder is
        ' waited on, then the encoder bat, so right_f.h264 is complete; then both consoles are asked
        ' to close.
        proc = System.Diagnostics.Process.Start(AppDomain.CurrentDomain.BaseDirectory() & "process.bat")
        proc1 = System.Diagnostics.Process.Start(AppDomain.CurrentDomain.BaseDirectory() & "process1.bat")

        proc2 = System.Diagnostics.Process.Start(AppDomain.CurrentDomain.BaseDirectory() & "ldecodp.exe")
        proc2.WaitForExit()
        proc1.WaitForExit()

        ' CloseMainWindow only asks each console window to close and does not wait for it to exit.
        proc1.CloseMainWindow()
        proc.CloseMainWindow()


        ' right_f.h264 is the right-eye stream that every builder reads.
        If My.Computer.FileSystem.FileExists("right_f.h264") = False Then
            MsgBox("Error - Right side encoding error. Please report", , "Error") : Exit Function
        End If

        ' resname follows the track number directly, so track 3 with AC3 gives the argument
        ' 3:sound.ac3. For MP3, eac3to extracts a WAV file, which the AVI builders later pass to
        ' lame.
        If audioac3.Checked Then
            resname = ":sound.ac3"
        End If
        If audiopcm.Checked Then
            resname = ":sound.wav"
        End If

        If audiomp3.Checked Then
            resname = ":sound.wav -down2"
        End If


        ' Track 0, from the placeholder entry, skips extraction entirely; the builders test the
        ' same number before adding audio.
        If audiocnum <> 0 Then
            sw = File.CreateText(AppDomain.CurrentDomain.BaseDirectory() & "process.bat")
            sw.WriteLine("@echo off")
            sw.WriteLine(funcBatArg(AppDomain.CurrentDomain.BaseDirectory() & "eac3\eac3to.exe") + " " + funcBatArg(sopenfle) + " " + CStr(audiocnum) + resname)
            sw.WriteLine("del process.bat")
            sw.Close()

            If My.Computer.FileSystem.FileExists(AppDomain.CurrentDomain.BaseDirectory() & "process.bat") = False Then
                MsgBox("Error - Sound bat could not be written. Please report", , "Error") : Exit Function
            End If

            proc = System.Diagnostics.Process.Start(AppDomain.CurrentDomain.BaseDirectory() & "process.bat")
            proc.WaitForExit()


            ' Substring(1, 9) strips the colon and any trailing option, so ":sound.ac3" gives
            ' sound.ac3 and ":sound.wav -down2" gives sound.wav.
            If My.Computer.FileSystem.FileExists(resname.Substring(1, 9)) = False Then
                MsgBox("Error - Sound extraction error. Please report", , "Error") : Exit Function
            End If
        End If

        ' One builder runs, chosen by the code validationFunc set from the format radios, and all
        ' builders get the same arguments.
        If s3dfrmat = "fMKV" Then
            funcmkv(audiocnum, sopenfle, soutpfle, s3dfrmat, sfrmrate, sbitrate, sreslin)
        End If

        If s3dfrmat = "fAVI" Then
            funcavi(audiocnum, sopenfle, soutpfle, s3dfrmat, sfrmrate, sbitrate, sreslin)
        End If

        If s3dfrmat = "mSBS" Then
            funcsbsm(audiocnum, sopenfle, soutpfle, s3dfrmat, sfrmrate, sbitrate, sreslin)
        End If

        If s3dfrmat = "hSBS" Then
            funcsbsh(audiocnum, sopenfle, soutpfle, s3dfrmat, sfrmrate, sbitrate, sreslin)
        End If

        If s3dfrmat = "hovu" Then
            funcovu(audiocnum, sopenfle, soutpfle, s3dfrmat, sfrmrate, sbitrate, sreslin)
        End If

        Exit Function

    End Function 'Write and execute demux bat and subsequent bats

    ''' <summary>
    ''' Produces two MKV files, one per eye, with the audio in the left one. formopt1_CheckedChanged
    ''' forces AC3, so sound.ac3 is the extracted file.
    ''' </summary>
    Private Function funcmkv(audiocnum As Integer, sopenfle As String, soutpfle As String, s3dfrmat As String, sfrmrate As String, sbitrate As String, sreslin As String) As Boolean 'MKV structure

        Dim sw As StreamWriter

        On Error Resume Next
        ' With the 25 Mbit/s preset the demuxed left stream is kept by renaming it; otherwise it
        ' is re-encoded to sbitrate. bitropt5_CheckedChanged allows that preset only with this
        ' format and the master side-by-side format.
        If bitropt5.Checked Then
            My.Computer.FileSystem.RenameFile("left.h264", "left_f.h264")
        Else
            sw = File.CreateText(AppDomain.CurrentDomain.BaseDirectory() & "process.bat")
            sw.WriteLine("@echo off")
            sw.WriteLine("ffmpeg.exe -s " + sreslin + " -i left.h264  -vcodec libx264 -b " + sbitrate + " -bt " + sbitrate + " left_f.h264")
            sw.WriteLine("del left.h264")
            sw.WriteLine("del process.bat")
            sw.Close()


            proc = System.Diagnostics.Process.Start(AppDomain.CurrentDomain.BaseDirectory() & "process.bat")
            proc.WaitForExit()
        End If


        sw = File.CreateText(AppDomain.CurrentDomain.BaseDirectory() & "process.bat")
        sw.WriteLine("@echo off")
        ' Track 0's default duration comes from the chosen rate, for example --default-duration
        ' 0:24000/1001fps.
        sw.WriteLine("mkvmerge -o " & funcBatArg(AppDomain.CurrentDomain.BaseDirectory() & "right.mkv") & " --default-duration 0:" + sfrmrate + "fps " & funcBatArg(AppDomain.CurrentDomain.BaseDirectory() & "right_f.h264"))
        sw.WriteLine("del process.bat")
        sw.Close()

        proc = System.Diagnostics.Process.Start(AppDomain.CurrentDomain.BaseDirectory() & "process.bat")
        proc.WaitForExit()


        sw = File.CreateText(AppDomain.CurrentDomain.BaseDirectory() & "process.bat")
        sw.WriteLine("@echo off")


        ' Audio is muxed into the left file only, and only when a track was extracted.
        If audiocnum <> 0 Then

            sw.WriteLine("mkvmerge -o " & funcBatArg(AppDomain.CurrentDomain.BaseDirectory() & "left.mkv") & " --default-duration 0:" + sfrmrate + "fps " & funcBatArg(AppDomain.CurrentDomain.BaseDirectory() & "left_f.h264") & " " & funcBatArg(AppDomain.CurrentDomain.BaseDirectory() & "sound.ac3"))

        Else
            sw.WriteLine("mkvmerge -o " & funcBatArg(AppDomain.CurrentDomain.BaseDirectory() & "left.mkv") & " --default-duration 0:" + sfrmrate + "fps " & funcBatArg(AppDomain.CurrentDomain.BaseDirectory() & "left_f.h264"))
        End If

        sw.WriteLine("del process.bat")
        sw.Close()

        proc = System.Diagnostics.Process.Start(AppDomain.CurrentDomain.BaseDirectory() & "process.bat")
        proc.WaitForExit()

        ' If either per-eye file is missing the method stops, leaving whatever exists in the
        ' application folder.
        If My.Computer.FileSystem.FileExists("left.mkv") = False Or My.Computer.FileSystem.FileExists("right.mkv") = False Then
            MsgBox("Error - MKV muxing error. Please report", , "Error") : Exit Function
        End If

        ' The results are copied to base-l.mkv and base-r.mkv, replacing earlier ones. Each
        ' temporary file is deleted only after its copy is found, so a failed copy leaves the
        ' result in the application folder.
        If soutpfle <> "" Then

            If My.Computer.FileSystem.FileExists(soutpfle + "-l.mkv") = True Then
                My.Computer.FileSystem.DeleteFile(soutpfle + "-l.mkv")
            End If
            If My.Computer.FileSystem.FileExists(soutpfle + "-r.mkv") = True Then
                My.Computer.FileSystem.DeleteFile(soutpfle + "-r.mkv")
            End If

            My.Computer.FileSystem.CopyFile(AppDomain.CurrentDomain.BaseDirectory() & "left.mkv", soutpfle + "-l.mkv")
            My.Computer.FileSystem.CopyFile(AppDomain.CurrentDomain.BaseDirectory() & "right.mkv", soutpfle + "-r.mkv")

            If My.Computer.FileSystem.FileExists(soutpfle + "-l.mkv") = True Then
                My.Computer.FileSystem.DeleteFile(AppDomain.CurrentDomain.BaseDirectory() & "left.mkv")
            Else : MsgBox("Error - Moving left file to output location failed, check root directory for output file", , "Error")
            End If

            If My.Computer.FileSystem.FileExists(soutpfle + "-r.mkv") = True Then
                My.Computer.FileSystem.DeleteFile(AppDomain.CurrentDomain.BaseDirectory() & "right.mkv")
            Else : MsgBox("Error - Moving right file to output location failed, check root directory for output file", , "Error")
            End If


        End If


        ' On Yes the encoded streams and sound.ac3 are deleted; the MKV files are not touched
        ' here.
        If MsgBox("Conversion complete. Do you want to delete pre-muxed content (left.h264, right.h264 and sound.ac3)?", MsgBoxStyle.YesNo, "Confirm") = MsgBoxResult.Yes Then

            My.Computer.FileSystem.DeleteFile(AppDomain.CurrentDomain.BaseDirectory() & "left_f.h264")
            My.Computer.FileSystem.DeleteFile(AppDomain.CurrentDomain.BaseDirectory() & "right_f.h264")
            My.Computer.FileSystem.DeleteFile(AppDomain.CurrentDomain.BaseDirectory() & "sound.ac3")
        Else
            Exit Function
        End If
        Exit Function

    End Function

    ''' <summary>
    ''' Builds two AVI files, one per eye, with the audio in the left one. The left eye is encoded
    ''' from left.h264 with no -r, and the right eye from right_f.h264 with the chosen rate.
    ''' </summary>
    Private Function funcavi(audiocnum As Integer, sopenfle As String, soutpfle As String, s3dfrmat As String, sfrmrate As String, sbitrate As String, sreslin As String) As Boolean 'AVI structure

        Dim sw As StreamWriter
        Dim saudioext As String
        saudioext = ""

        On Error Resume Next

        sw = File.CreateText(AppDomain.CurrentDomain.BaseDirectory() & "process.bat")
        sw.WriteLine("@echo off")
        sw.WriteLine("ffmpeg.exe -s " + sreslin + " -i left.h264  -vcodec libx264 -b " + sbitrate + " -bt " + sbitrate + " left_f.avi")
        sw.WriteLine("del process.bat")
        sw.Close()


        proc = System.Diagnostics.Process.Start(AppDomain.CurrentDomain.BaseDirectory() & "process.bat")
        proc.WaitForExit()


        sw = File.CreateText(AppDomain.CurrentDomain.BaseDirectory() & "process.bat")
        sw.WriteLine("@echo off")
        sw.WriteLine("ffmpeg.exe -s " + sreslin + " -r " + sfrmrate + " -i right_f.h264  -vcodec libx264 -b " + sbitrate + " -bt " + sbitrate + " right_f.avi")
        sw.WriteLine("del process.bat")
        sw.Close()


        proc = System.Diagnostics.Process.Start(AppDomain.CurrentDomain.BaseDirectory() & "process.bat")
        proc.WaitForExit()

        ' formopt2_CheckedChanged disables AC3 and defaults to PCM, so for this format the
        ' extension is wav or mp3.
        If audioac3.Checked Then
            saudioext = "ac3"
        End If
        If audiopcm.Checked Then
            saudioext = "wav"
        End If

        If audiomp3.Checked Then
            saudioext = "mp3"
        End If

        sw = File.CreateText(AppDomain.CurrentDomain.BaseDirectory() & "process.bat")
        sw.WriteLine("@echo off")
        If audiocnum <> 0 Then

            ' For MP3, lame turns the extracted sound.wav into sound.mp3 before muxing, and
            ' saudioext names the file that then exists. Video and audio are both copied into
            ' left_aud.avi without re-encoding.
            If saudioext = "mp3" Then
                sw.WriteLine("x86\lame.exe sound.wav sound.mp3")
                sw.WriteLine("del sound.wav")
            End If

            sw.WriteLine("ffmpeg.exe -s " + sreslin + " -i sound." + saudioext + " -i left_f.avi  -vcodec copy -acodec copy left_aud.avi")
        Else
            sw.WriteLine("ffmpeg.exe -s " + sreslin + " -i left_f.avi  -vcodec copy left_aud.avi")
        End If

        sw.WriteLine("del process.bat")
        sw.Close()

        proc = System.Diagnostics.Process.Start(AppDomain.CurrentDomain.BaseDirectory() & "process.bat")
        proc.WaitForExit()

        ' Copying to base-l.avi and base-r.avi follows the same delete, copy and verify order as
        ' the MKV builder.
        If soutpfle <> "" Then

            If My.Computer.FileSystem.FileExists(soutpfle + "-l.avi") = True Then
                My.Computer.FileSystem.DeleteFile(soutpfle + "-l.avi")
            End If
            If My.Computer.FileSystem.FileExists(soutpfle + "-r.avi") = True Then
                My.Computer.FileSystem.DeleteFile(soutpfle + "-r.avi")
            End If


            My.Computer.FileSystem.CopyFile(AppDomain.CurrentDomain.BaseDirectory() & "left_aud.avi", soutpfle + "-l.avi")
            My.Computer.FileSystem.CopyFile(AppDomain.CurrentDomain.BaseDirectory() & "right_f.avi", soutpfle + "-r.avi")

            If My.Computer.FileSystem.FileExists(soutpfle + "-l.avi") = True Then
                My.Computer.FileSystem.DeleteFile(AppDomain.CurrentDomain.BaseDirectory() & "left_aud.avi")
            Else : MsgBox("Error - Moving left file to output location failed, check root directory for output file", , "Error")
            End If


            If My.Computer.FileSystem.FileExists(soutpfle + "-r.avi") = True Then
                My.Computer.FileSystem.DeleteFile(AppDomain.CurrentDomain.BaseDirectory() & "right_f.avi")
            Else : MsgBox("Error - Moving right file to output location failed, check root directory for output file", , "Error")
            End If


        End If


        ' On Yes the two encoded H.264 files and the audio-less left_f.avi are deleted.
        If MsgBox("Conversion complete. Do you want to delete pre-muxed content (left.h264, left_f.avi, right.h264 and sound.*)?", MsgBoxStyle.YesNo, "Confirm") = MsgBoxResult.Yes Then

            My.Computer.FileSystem.DeleteFile(AppDomain.CurrentDomain.BaseDirectory() & "left_f.h264")
            My.Computer.FileSystem.DeleteFile(AppDomain.CurrentDomain.BaseDirectory() & "right_f.h264")
            My.Computer.FileSystem.DeleteFile(AppDomain.CurrentDomain.BaseDirectory() & "left_f.avi")

        Else
            Exit Function
        End If
        Exit Function

    End Function

    ''' <summary>
    ''' Builds one side-by-side MKV. Both eyes are first muxed to MKV without audio, an AviSynth
    ''' script stacks them, ffmpeg encodes the stack, and mkvmerge adds sound.ac3.
    ''' formopt3_CheckedChanged forces AC3 for this format.
    ''' </summary>
    Private Function funcsbsm(audiocnum As Integer, sopenfle As String, soutpfle As String, s3dfrmat As String, sfrmrate As String, sbitrate As String, sreslin As String) As Boolean 'Side by side master (needs avisynth)

        Dim sw As StreamWriter

        On Error Resume Next
        ' The left stream is kept or re-encoded by the same rule as in funcmkv.
        If bitropt5.Checked Then
            My.Computer.FileSystem.RenameFile("left.h264", "left_f.h264")
        Else
            sw = File.CreateText(AppDomain.CurrentDomain.BaseDirectory() & "process.bat")
            sw.WriteLine("@echo off")
            sw.WriteLine("ffmpeg.exe -s " + sreslin + " -i left.h264  -vcodec libx264 -b " + sbitrate + " -bt " + sbitrate + " left_f.h264")
            sw.WriteLine("del left.h264")
            sw.WriteLine("del process.bat")
            sw.Close()


            proc = System.Diagnostics.Process.Start(AppDomain.CurrentDomain.BaseDirectory() & "process.bat")
            proc.WaitForExit()
        End If


        sw = File.CreateText(AppDomain.CurrentDomain.BaseDirectory() & "process.bat")
        sw.WriteLine("@echo off")
        ' The per-eye MKVs are the files that DirectShowSource opens in msbs.avs.
        sw.WriteLine("mkvmerge -o " & funcBatArg(AppDomain.CurrentDomain.BaseDirectory() & "right.mkv") & " --default-duration 0:" + sfrmrate + "fps " & funcBatArg(AppDomain.CurrentDomain.BaseDirectory() & "right_f.h264"))
        sw.WriteLine("del process.bat")
        sw.Close()

        proc = System.Diagnostics.Process.Start(AppDomain.CurrentDomain.BaseDirectory() & "process.bat")
        proc.WaitForExit()

        sw = File.CreateText(AppDomain.CurrentDomain.BaseDirectory() & "process.bat")
        sw.WriteLine("@echo off")
        sw.WriteLine("mkvmerge -o " & funcBatArg(AppDomain.CurrentDomain.BaseDirectory() & "left.mkv") & " --default-duration 0:" + sfrmrate + "fps " & funcBatArg(AppDomain.CurrentDomain.BaseDirectory() & "left_f.h264"))

        sw.WriteLine("del process.bat")
        sw.Close()

        proc = System.Diagnostics.Process.Start(AppDomain.CurrentDomain.BaseDirectory() & "process.bat")
        proc.WaitForExit()


        ' The script stacks left and right side by side and resizes the result to 1920x1080. Two
        ' 1920x1080 eyes make 3840x1080, so each eye ends up 960 pixels wide.
        sw = File.CreateText("msbs.avs")
        sw.WriteLine("video1 = DirectShowSource(" & Chr(34) & "left.mkv" & Chr(34) & ")")
        sw.WriteLine("video2 = DirectShowSource(" & Chr(34) & "right.mkv" & Chr(34) & ")")
        sw.WriteLine("video = StackHorizontal(video1, video2)")
        sw.WriteLine("BicubicResize (video, 1920, 1080)")
        sw.Close()

        sw = File.CreateText(AppDomain.CurrentDomain.BaseDirectory() & "process.bat")
        sw.WriteLine("@echo off")
        ' The chosen rate applies to the script input, to the encoded output and to the mux.
        sw.WriteLine("ffmpeg.exe -s " + sreslin + " -r " + sfrmrate + " -i msbs.avs -vcodec libx264 -r " + sfrmrate + " -b " + sbitrate + " -bt " + sbitrate + " comb.h264")
        sw.WriteLine("del process.bat")
        sw.Close()
        proc = System.Diagnostics.Process.Start(AppDomain.CurrentDomain.BaseDirectory() & "process.bat")
        proc.WaitForExit()


        sw = File.CreateText(AppDomain.CurrentDomain.BaseDirectory() & "process.bat")
        sw.WriteLine("@echo off")

        If audiocnum <> 0 Then

            ' The encoded stack is muxed with sound.ac3 when a track was extracted, otherwise on
            ' its own.
            sw.WriteLine("mkvmerge -o " & funcBatArg(AppDomain.CurrentDomain.BaseDirectory() & "comb.mkv") & " --default-duration 0:" + sfrmrate + "fps " & funcBatArg(AppDomain.CurrentDomain.BaseDirectory() & "comb.h264") & " " & funcBatArg(AppDomain.CurrentDomain.BaseDirectory() & "sound.ac3"))
        Else

            sw.WriteLine("mkvmerge -o " & funcBatArg(AppDomain.CurrentDomain.BaseDirectory() & "comb.mkv") & " --default-duration 0:" + sfrmrate + "fps " & funcBatArg(AppDomain.CurrentDomain.BaseDirectory() & "comb.h264"))
        End If

        sw.WriteLine("del process.bat")
        sw.Close()

        proc = System.Diagnostics.Process.Start(AppDomain.CurrentDomain.BaseDirectory() & "process.bat")
        proc.WaitForExit()

        ' A missing comb.mkv stops the method. On Yes the two per-eye MKVs are deleted first.
        If My.Computer.FileSystem.FileExists("comb.mkv") = False Then
            If MsgBox("It does not appear that the side by side MKV file was created, maybe due to not having AVISynth installed. Do you want to delete pre-muxed content (left.mkv, right.mkv and sound.ac3)?", MsgBoxStyle.YesNo, "Confirm") = MsgBoxResult.Yes Then

                My.Computer.FileSystem.DeleteFile(AppDomain.CurrentDomain.BaseDirectory() & "left.mkv")
                My.Computer.FileSystem.DeleteFile(AppDomain.CurrentDomain.BaseDirectory() & "right.mkv")
                Exit Function
            Else
                Exit Function
            End If
        End If


        ' The single result is copied to base.mkv, for example D:\v\film.mkv, and comb.mkv is
        ' removed only after the copy is found.
        If soutpfle <> "" Then

            If My.Computer.FileSystem.FileExists(soutpfle + ".mkv") = True Then
                My.Computer.FileSystem.DeleteFile(soutpfle + ".mkv")
            End If


            My.Computer.FileSystem.CopyFile(AppDomain.CurrentDomain.BaseDirectory() & "comb.mkv", soutpfle + ".mkv")


            If My.Computer.FileSystem.FileExists(soutpfle + ".mkv") = True Then
                My.Computer.FileSystem.DeleteFile(AppDomain.CurrentDomain.BaseDirectory() & "comb.mkv")
            Else : MsgBox("Error - Moving final file to output location failed, check root directory for output file", , "Error")
            End If


        End If


        ' On Yes only left.mkv and right.mkv, the script inputs, are deleted.
        If MsgBox("Conversion complete. Do you want to delete pre-muxed content (left.mkv, right.mkv and sound.*)?", MsgBoxStyle.YesNo, "Confirm") = MsgBoxResult.Yes Then

            My.Computer.FileSystem.DeleteFile(AppDomain.CurrentDomain.BaseDirectory() & "left.mkv")
            My.Computer.FileSystem.DeleteFile(AppDomain.CurrentDomain.BaseDirectory() & "right.mkv")
        Else
            Exit Function
        End If

    End Function

    ''' <summary>
    ''' Builds one side-by-side AVI. Each eye is encoded to AVI at the chosen rate, then hsbs.avs
    ''' stacks the two, and ffmpeg encodes the stack with the audio stream copied in.
    ''' </summary>
    Private Function funcsbsh(audiocnum As Integer, sopenfle As String, soutpfle As String, s3dfrmat As String, sfrmrate As String, sbitrate As String, sreslin As String) As Boolean 'Side by side half (needs avisynth)

        Dim sw As StreamWriter
        Dim saudioext As String
        saudioext = ""

        On Error Resume Next

        ' The H.264 sources are deleted once each AVI is written, so a new conversion must start
        ' again from funcWritBat.
        sw = File.CreateText(AppDomain.CurrentDomain.BaseDirectory() & "process.bat")
        sw.WriteLine("@echo off")
        sw.WriteLine("ffmpeg.exe -s " + sreslin + " -r " + sfrmrate + " -i left.h264 -vcodec libx264 -b " + sbitrate + " -bt " + sbitrate + " left_f.avi")
        sw.WriteLine("del left.h264")
        sw.WriteLine("del process.bat")
        sw.Close()

        proc = System.Diagnostics.Process.Start(AppDomain.CurrentDomain.BaseDirectory() & "process.bat")
        proc.WaitForExit()

        sw = File.CreateText(AppDomain.CurrentDomain.BaseDirectory() & "process.bat")
        sw.WriteLine("@echo off")

        sw.WriteLine("ffmpeg.exe -s  " + sreslin + " -r " + sfrmrate + " -i right_f.h264 -vcodec libx264 -b " + sbitrate + " -bt " + sbitrate + " right_f.avi")

        sw.WriteLine("del right_f.h264")
        sw.WriteLine("del process.bat")
        sw.Close()

        proc = System.Diagnostics.Process.Start(AppDomain.CurrentDomain.BaseDirectory() & "process.bat")
        proc.WaitForExit()

        ' avisource opens both AVIs, and the stack is resized to 1920x1080. For example, two
        ' 1280x720 eyes give 2560x720, which is scaled so each eye is 960x1080.
        sw = File.CreateText("hsbs.avs")
        sw.WriteLine("video1 = avisource(" & Chr(34) & "left_f.avi" & Chr(34) & ")")
        sw.WriteLine("video2 = avisource(" & Chr(34) & "right_f.avi" & Chr(34) & ")")
        sw.WriteLine("video = StackHorizontal(video1, video2)")
        sw.WriteLine("BicubicResize (video, 1920, 1080)")
        sw.Close()

        ' formopt4_CheckedChanged disables AC3 and defaults to MP3, so the extension is mp3 or
        ' wav.
        If audioac3.Checked Then
            saudioext = "ac3"
        End If
        If audiopcm.Checked Then
            saudioext = "wav"
        End If

        If audiomp3.Checked Then
            saudioext = "mp3"
        End If
        sw = File.CreateText(AppDomain.CurrentDomain.BaseDirectory() & "process.bat")
        sw.WriteLine("@echo off")
        ' For MP3, lame first encodes the extracted WAV. The audio is then copied into comb.avi
        ' while the video is encoded at sbitrate.
        If audiocnum <> 0 Then
            If saudioext = "mp3" Then
                sw.WriteLine("x86\lame.exe sound.wav sound.mp3")
                sw.WriteLine("del sound.wav")
            End If
            sw.WriteLine("ffmpeg.exe -s " + sreslin + " -r " + sfrmrate + " -i hsbs.avs -i sound." + saudioext + " -vcodec libx264 -acodec copy -b " + sbitrate + " -bt " + sbitrate + " comb.avi")
        Else

            sw.WriteLine("ffmpeg.exe -s " + sreslin + " -r " + sfrmrate + " -i hsbs.avs -vcodec libx264 -b " + sbitrate + " -bt " + sbitrate + " comb.avi")
        End If

        sw.WriteLine("del process.bat")
        sw.Close()
        proc = System.Diagnostics.Process.Start(AppDomain.CurrentDomain.BaseDirectory() & "process.bat")
        proc.WaitForExit()

        ' A missing comb.avi stops the method. On Yes the two per-eye AVIs are deleted first.
        If My.Computer.FileSystem.FileExists("comb.avi") = False Then
            If MsgBox("It does not appear that the side by side AVI file was created, maybe due to not having AVISynth installed. Do you want to delete pre-muxed content (left_f.avi, right_f.avi and sound.*)?", MsgBoxStyle.YesNo, "Confirm") = MsgBoxResult.Yes Then

                My.Computer.FileSystem.DeleteFile(AppDomain.CurrentDomain.BaseDirectory() & "left_f.avi")
                My.Computer.FileSystem.DeleteFile(AppDomain.CurrentDomain.BaseDirectory() & "right_f.avi")
                Exit Function
            Else
                Exit Function
            End If
        End If

        ' The result is copied to base.avi, and comb.avi is removed only after the copy is found.
        If soutpfle <> "" Then

            If My.Computer.FileSystem.FileExists(soutpfle + ".avi") = True Then
                My.Computer.FileSystem.DeleteFile(soutpfle + ".avi")
            End If


            My.Computer.FileSystem.CopyFile(AppDomain.CurrentDomain.BaseDirectory() & "comb.avi", soutpfle + ".avi")


            If My.Computer.FileSystem.FileExists(soutpfle + ".avi") = True Then
                My.Computer.FileSystem.DeleteFile(AppDomain.CurrentDomain.BaseDirectory() & "comb.avi")
            Else : MsgBox("Error - Moving final file to output location failed, check root directory for output file", , "Error")
            End If


        End If

        ' On Yes the two per-eye AVIs, the script inputs, are deleted.
        If MsgBox("Conversion complete. Do you want to delete pre-muxed content (left_f.avi, right_f.avi and sound.*)?", MsgBoxStyle.YesNo, "Confirm") = MsgBoxResult.Yes Then

            My.Computer.FileSystem.DeleteFile(AppDomain.CurrentDomain.BaseDirectory() & "left_f.avi")
            My.Computer.FileSystem.DeleteFile(AppDomain.CurrentDomain.BaseDirectory() & "right_f.avi")

        Else
            Exit Function
        End If
        Exit Function

    End Function


    ''' <summary>
    ''' Follows the same stages as funcsbsh, but hovu.avs stacks the eyes vertically. Two 1920x1080
    ''' eyes make 1920x2160, which is resized to 1920x1080 with each eye at half height.
    ''' formopt5_CheckedChanged disables AC3 and defaults to MP3.
    ''' </summary>
    Private Function funcovu(audiocnum As Integer, sopenfle As String, soutpfle As String, s3dfrmat As String, sfrmrate As String, sbitrate As String, sreslin As String) As Boolean 'Over/under (needs avisynth)

        Dim sw As StreamWriter
        Dim saudioext As String
        saudioext = ""

        On Error Resume Next

        sw = File.CreateText(AppDomain.CurrentDomain.BaseDirectory() & "process.bat")
        sw.WriteLine("@echo off")
        sw.WriteLine("ffmpeg.exe -s " + sreslin + " -r " + sfrmrate + " -i left.h264 -vcodec libx264 -b " + sbitrate + " -bt " + sbitrate + " left_f.avi")
        sw.WriteLine("del left.h264")
        sw.WriteLine("del process.bat")
        sw.Close()

        proc = System.Diagnostics.Process.Start(AppDomain.CurrentDomain.BaseDirectory() & "process.bat")
        proc.WaitForExit()

        sw = File.CreateText(AppDomain.CurrentDomain.BaseDirectory() & "process.bat")
        sw.WriteLine("@echo off")
        sw.WriteLine("ffmpeg.exe -s  " + sreslin + " -r " + sfrmrate + " -i right_f.h264 -vcodec libx264 -b " + sbitrate + " -bt " + sbitrate + " right_f.avi")

        sw.WriteLine("del right_f.h264")
        sw.WriteLine("del process.bat")
        sw.Close()

        proc = System.Diagnostics.Process.Start(AppDomain.CurrentDomain.BaseDirectory() & "process.bat")
        proc.WaitForExit()

        sw = File.CreateText("hovu.avs")
        sw.WriteLine("video1 = avisource(" & Chr(34) & "left_f.avi" & Chr(34) & ")")
        sw.WriteLine("video2 = avisource(" & Chr(34) & "right_f.avi" & Chr(34) & ")")
        sw.WriteLine("video = StackVertical(video1, video2)")
        sw.WriteLine("BicubicResize (video, 1920, 1080)")
        sw.Close()

        If audioac3.Checked Then
            saudioext = "ac3"
        End If
        If audiopcm.Checked Then
            saudioext = "wav"
        End If

        If audiomp3.Checked Then
            saudioext = "mp3"
        End If

        sw = File.CreateText(AppDomain.CurrentDomain.BaseDirectory() & "process.bat")
        sw.WriteLine("@echo off")
        ' With a track, MP3 is first made from sound.wav by lame, and the audio is copied while
        ' the stack is encoded.
        If audiocnum <> 0 Then
            If saudioext = "mp3" Then
                sw.WriteLine("x86\lame.exe sound.wav sound.mp3")
                sw.WriteLine("del sound.wav")
            End If
            sw.WriteLine("ffmpeg.exe -s " + sreslin + " -r " + sfrmrate + " -i hovu.avs -i sound." + saudioext + " -vcodec libx264 -acodec copy -b " + sbitrate + " -bt " + sbitrate + " comb.avi")
        Else
            sw.WriteLine("ffmpeg.exe -s " + sreslin + " -r " + sfrmrate + " -i hovu.avs -vcodec libx264 -b " + sbitrate + " -bt " + sbitrate + " comb.avi")
        End If

        sw.WriteLine("del process.bat")
        sw.Close()
        proc = System.Diagnostics.Process.Start(AppDomain.CurrentDomain.BaseDirectory() & "process.bat")
        proc.WaitForExit()

        ' The failure check and cleanup prompt mirror funcsbsh and use the same file names.
        If My.Computer.FileSystem.FileExists("comb.avi") = False Then
            If MsgBox("It does not appear that the side by side AVI file was created, maybe due to not having AVISynth installed. Do you want to delete pre-muxed content (left_f.avi, right_f.avi and sound.*)?", MsgBoxStyle.YesNo, "Confirm") = MsgBoxResult.Yes Then

                My.Computer.FileSystem.DeleteFile(AppDomain.CurrentDomain.BaseDirectory() & "left_f.avi")
                My.Computer.FileSystem.DeleteFile(AppDomain.CurrentDomain.BaseDirectory() & "right_f.avi")
                Exit Function
            Else
                Exit Function
            End If
        End If

        ' Copy, verify and delete follow the same order as in funcsbsh, with base.avi as the
        ' target.
        If soutpfle <> "" Then

            If My.Computer.FileSystem.FileExists(soutpfle + ".avi") = True Then
                My.Computer.FileSystem.DeleteFile(soutpfle + ".avi")
            End If


            My.Computer.FileSystem.CopyFile(AppDomain.CurrentDomain.BaseDirectory() & "comb.avi", soutpfle + ".avi")


            If My.Computer.FileSystem.FileExists(soutpfle + ".avi") = True Then
                My.Computer.FileSystem.DeleteFile(AppDomain.CurrentDomain.BaseDirectory() & "comb.avi")
            Else : MsgBox("Error - Moving final file to output location failed, check root directory for output file", , "Error")
            End If


        End If

        If MsgBox("Conversion complete. Do you want to delete pre-muxed content (left_f.avi, right_f.avi and sound.*)?", MsgBoxStyle.YesNo, "Confirm") = MsgBoxResult.Yes Then

            My.Computer.FileSystem.DeleteFile(AppDomain.CurrentDomain.BaseDirectory() & "left_f.avi")
            My.Computer.FileSystem.DeleteFile(AppDomain.CurrentDomain.BaseDirectory() & "right_f.avi")

        Else
            Exit Function
        End If
        Exit Function

    End Function


    ''' <summary>
    ''' The MKV output muxes sound.ac3, so AC3 is the only audio option left enabled, and it is
    ''' selected.
    ''' </summary>
    Private Sub formopt1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles formopt1.CheckedChanged
        If formopt1.Checked Then
            audiomp3.Enabled = False : audiopcm.Enabled = False : audioac3.Enabled = True : audioac3.Checked = True

        End If
    End Sub

    ''' <summary>
    ''' AVI allows PCM or MP3, disables AC3 and switches to PCM.
    ''' </summary>
    Private Sub formopt2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles formopt2.CheckedChanged
        If formopt2.Checked Then
            audiomp3.Enabled = True : audiopcm.Enabled = True : audioac3.Enabled = False : audiopcm.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' The master side-by-side format also muxes sound.ac3, so AC3 is forced as for MKV.
    ''' </summary>
    Private Sub formopt3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles formopt3.CheckedChanged
        If formopt3.Checked Then
            audiomp3.Enabled = False : audiopcm.Enabled = False : audioac3.Enabled = True : audioac3.Checked = True

        End If
    End Sub

    ''' <summary>
    ''' This handler and the next one, for half side by side and over/under, default to MP3, allow
    ''' PCM and disable AC3.
    ''' </summary>
    Private Sub formopt4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles formopt4.CheckedChanged
        If formopt4.Checked Then
            audiomp3.Enabled = True : audiopcm.Enabled = True : audioac3.Enabled = False : audiomp3.Checked = True
        End If
    End Sub

    Private Sub formopt5_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles formopt5.CheckedChanged
        If formopt5.Checked Then
            audiomp3.Enabled = True : audiopcm.Enabled = True : audioac3.Enabled = False : audiomp3.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Keeps SaveFileDialog2's file name up to and including the last backslash, then starts
    ''' process.bat in that folder without waiting. For example, C:\work\job.txt gives
    ''' C:\work\process.bat.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim scmdfolder As String

        scmdfolder = SaveFileDialog2.FileName

        scmdfolder = scmdfolder.Substring(0, InStrRev(scmdfolder, "\"))
        proc = System.Diagnostics.Process.Start(scmdfolder + "process.bat")

    End Sub

    ''' <summary>
    ''' Passes a fixed web address to the shell, which opens it in the default browser.
    ''' </summary>
    Private Sub PictureBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.Click

        System.Diagnostics.Process.Start("https://www.paypal.com/cgi-bin/webscr?cmd=_donations&business=donations@mail.example&lc=GB&item_name=Donation&no_note=0&currency_code=GBP&bn=PP-DonationsBF:btn_donateCC_LG.gif:NonHostedGuest")

    End Sub


    ''' <summary>
    ''' The 25 Mbit/s preset disables the three formats whose builders always re-encode the left eye
    ''' (AVI, half side by side and over/under) and switches to MKV. Unchecking the preset enables
    ''' them again.
    ''' </summary>
    Private Sub bitropt5_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bitropt5.CheckedChanged

        If bitropt5.Checked = True Then
            formopt2.Enabled = False : formopt4.Enabled = False : formopt5.Enabled = False : formopt1.Checked = True
        End If

        If bitropt5.Checked = False Then
            formopt2.Enabled = True : formopt4.Enabled = True : formopt5.Enabled = True
        End If

    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick

    End Sub
End Class
