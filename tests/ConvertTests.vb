Imports System.IO

''' <summary>Start checks the choices, then each format leaves its files.</summary>
Public Class ConvertTests

    ''' <summary>
    ''' Every Prepare call that names an output deletes and recreates this folder. Each Using block
    ''' therefore sees only what its own conversion wrote. It lies under Media.folder, so the
    ''' generated inputs and the outputs share one root.
    ''' </summary>
    Private ReadOnly outputFolder As String = Path.Combine(Path.GetTempPath(), "ssif-tests", "out")

    ''' <summary>Opens the input, names the output (none when Nothing) and picks the format.</summary>
    Private Function Prepare(input As String, output As String, format As String, Optional folder As String = Nothing) As ProgramUnderTest
        ' Constructing the program also sets the current folder to the program's folder, the copy
        ' when one is given. Relative names used later, such as left.mkv, left_f.h264 and
        ' marker.txt, resolve there.
        Dim program As New ProgramUnderTest(folder)
        ' ClickAndChoose clicks the open button, fills the file dialog and waits for the click
        ' handler to return, so the input is set before the output is chosen.
        program.ClickAndChoose("btnOpenF", input)
        If output IsNot Nothing Then
            ' The wipe happens before the output dialog runs, so files left by an earlier block
            ' cannot satisfy a later block's assertions. With output Nothing, nothing is deleted
            ' and the output button is never pressed.
            If Directory.Exists(outputFolder) Then Directory.Delete(outputFolder, True)
            Directory.CreateDirectory(outputFolder)
            ' The chosen name, e.g. "out.xxx", serves only as a base. The tests then look for
            ' out-l.mkv and out-r.mkv, or out.mkv or out.avi, in the same folder.
            program.ClickAndChoose("btnOutpt", Path.Combine(outputFolder, output))
        End If
        ' Checking a radio button has to happen on the UI thread, so it goes through OnUi, which
        ' calls Form.Invoke.
        program.OnUi(Sub() program.Control(Of RadioButton)(format).Checked = True)
        Return program
    End Function

    ''' <summary>Starts the conversion and answers Yes to its closing message.</summary>
    Private Shared Sub Convert(program As ProgramUnderTest)
        ' Click only posts the click with BeginInvoke, so the conversion keeps running while
        ' Answer polls for the closing box.
        program.Click("btnStart")
        ' The 600-second wait covers the whole conversion before the box appears. WaitIdle then
        ' waits for the handler to return once the box is answered.
        Assert.StartsWith("Conversion complete.", program.Answer(DialogResult.Yes, 600))
        program.WaitIdle()
    End Sub

    ''' <summary>codec|width|height of each stream, e.g. "h264|1920|1080 ac3".</summary>
    Private Shared Function Streams(file As String) As String
        ' A missing output fails here with its path as the message, rather than as an empty
        ' ffprobe result.
        Assert.True(IO.File.Exists(file), file)
        ' The compact writer with p=0:nk=1 prints one line per stream, values only, joined by "|".
        ' Trim drops the last newline and the Replace joins the lines with spaces, giving e.g.
        ' "h264|1920|1080 ac3".
        Return Media.Run("ffprobe", "-v error -show_entries stream=codec_name,width,height -of compact=p=0:nk=1 """ & file & """").Trim().Replace(vbLf, " ")
    End Function

    ''' <summary>One value of the first video stream, counted where asked: e.g. "r_frame_rate", "nb_read_frames".</summary>
    Private Shared Function VideoValue(file As String, entry As String) As String
        ' -count_frames makes ffprobe decode the stream so that nb_read_frames is filled. With
        ' -select_streams v:0 the first line holds the first video stream's value.
        Return Media.Run("ffprobe", "-v error -count_frames -select_streams v:0 -show_entries stream=" & entry & " -of csv=p=0 """ & file & """").Split(CChar(vbLf))(0)
    End Function

    ''' <summary>PSNR in dB between the output's frames and the two eyes of the input put together.</summary>
    Private Shared Function LikeEyes(output As String, input As String, stack As String) As Double
        ' The input's two video streams are stacked, scaled to 1920x1080 and, like the output,
        ' converted to yuv420p, so psnr compares frames of one size and format. For example, two
        ' 1280x720 eyes hstacked give 2560x720 before scaling.
        Dim graph = "[1:v:0][1:v:1]" & stack & ",scale=1920:1080,format=yuv420p[eyes];[0:v]format=yuv420p[out];[out][eyes]psnr"
        ' With -f null - nothing is written; psnr prints its summary on stderr, which is why only
        ' stderr is redirected.
        Dim info As New ProcessStartInfo("ffmpeg", "-i """ & output & """ -i """ & input & """ -filter_complex """ & graph & """ -f null -") With {.UseShellExecute = False, .RedirectStandardError = True}
        Using proc = Process.Start(info)
            ' Reading stderr to the end before WaitForExit keeps ffmpeg from stalling on a full
            ' pipe.
            Dim log = proc.StandardError.ReadToEnd()
            proc.WaitForExit()
            ' The invariant culture reads the "average:" value with a decimal point under any
            ' locale.
            Return Double.Parse(Text.RegularExpressions.Regex.Match(log, "average:([0-9.]+)").Groups(1).Value, Globalization.CultureInfo.InvariantCulture)
        End Using
    End Function

    <Fact>
    Public Sub MkvLeavesLeftAndRightFiles()
        ' With audio, the input carries an AC3 and a DTS track; only ac3 is expected, and only in
        ' the left file.
        Dim input = Media.Ssif("1920x1080", "24000/1001", True)
        Using program = Prepare(input, "out.xxx", "formopt1")
            Convert(program)
            Assert.Equal("h264|1920|1080 ac3", Streams(Path.Combine(outputFolder, "out-l.mkv")))
            Assert.Equal("h264|1920|1080", Streams(Path.Combine(outputFolder, "out-r.mkv")))
            Assert.Equal("24000/1001", VideoValue(Path.Combine(outputFolder, "out-l.mkv"), "r_frame_rate"))
            ' The input's eyes carry cabac=0 in their encoder text, so its absence here shows the
            ' left video at the default bitrate choice was not copied from the input.
            Assert.DoesNotContain("cabac=0", File.ReadAllText(Path.Combine(outputFolder, "out-l.mkv")))
            ' These names are relative to the program's folder; with an output folder chosen, they
            ' must not remain there. Compare the last test, where with no output left_f.h264
            ' stays.
            Assert.False(File.Exists("left_f.h264"))
            Assert.False(File.Exists("right_f.h264"))
        End Using
        ' Without audio the file name lacks "-audio", so Media makes and caches a separate input.
        Using program = Prepare(Media.Ssif("1920x1080", "24000/1001", False), "out.xxx", "formopt1")
            ' bitropt5 is chosen after the format; FormTests shows it forces formopt1.
            program.OnUi(Sub() program.Control(Of RadioButton)("bitropt5").Checked = True)
            Convert(program)
            ' The input's eyes were made with x264's ultrafast preset, which writes cabac=0.
            Assert.Contains("cabac=0", File.ReadAllText(Path.Combine(outputFolder, "out-l.mkv")))
            ' The right eye is muxed only once its encoder has ended.
            Assert.Equal(VideoValue(input, "nb_read_frames"), VideoValue(Path.Combine(outputFolder, "out-r.mkv"), "nb_read_frames"))
        End Using
        ' From a program folder whose path has a space in it.
        Using program = Prepare(input, "out.xxx", "formopt1", ProgramUnderTest.CopyWithSpace())
            ' A program folder named "program files" must still yield a complete conversion and
            ' the same left file.
            Convert(program)
            Assert.Equal("h264|1920|1080 ac3", Streams(Path.Combine(outputFolder, "out-l.mkv")))
        End Using
        ' A mux that fails (here mkvmerge ends with an error) is reported, not shown as complete.
        Dim failing = Path.Combine(Media.folder, "failing")
        Directory.CreateDirectory(failing)
        Media.WriteScript(Path.Combine(failing, "mkvmerge"), "exit 2")
        Dim searchPath = Environment.GetEnvironmentVariable("PATH")
        ' Prepending the folder makes processes started from now on find this mkvmerge before the
        ' real one.
        Environment.SetEnvironmentVariable("PATH", failing & Path.PathSeparator & searchPath)
        Try
            Using program = Prepare(input, "out.xxx", "formopt1")
                program.Click("btnStart")
                ' The error box gets OK. WaitIdle then lets the handler finish before Dispose
                ' closes the form.
                Assert.Equal("Error - MKV muxing error. Please report", program.Answer(DialogResult.OK, 600))
                program.WaitIdle()
            End Using
        Finally
            ' PATH is restored even when an assertion fails, so later tests reach the real
            ' mkvmerge.
            Environment.SetEnvironmentVariable("PATH", searchPath)
        End Try
    End Sub

    <Fact>
    Public Sub AviLeavesLeftAndRightFiles()
        ' formopt2 makes AVI files, and FormTests shows it switches the audio to pcm, hence
        ' pcm_s16le in the left file.
        Using program = Prepare(Media.Ssif("1920x1080", "24000/1001", True), "out.xxx", "formopt2")
            Convert(program)
            Assert.Equal("h264|1920|1080 pcm_s16le", Streams(Path.Combine(outputFolder, "out-l.avi")))
            Assert.Equal("h264|1920|1080", Streams(Path.Combine(outputFolder, "out-r.avi")))
            Assert.Equal("24000/1001", VideoValue(Path.Combine(outputFolder, "out-r.avi"), "r_frame_rate"))
        End Using
        ' Without audio in the input, both AVI files hold the video stream alone.
        Using program = Prepare(Media.Ssif("1920x1080", "24000/1001", False), "out.xxx", "formopt2")
            Convert(program)
            Assert.Equal("h264|1920|1080", Streams(Path.Combine(outputFolder, "out-l.avi")))
            Assert.Equal("h264|1920|1080", Streams(Path.Combine(outputFolder, "out-r.avi")))
        End Using
    End Sub

    ''' <summary>
    ''' Each row gives a format, an audio button, the output file, the expected streams, the stack
    ''' used to rebuild the eyes, and the input size and rate. The first row's 1280x720 at
    ''' 60000/1001 eyes still come out 1920x1080.
    ''' </summary>
    <Theory>
    <InlineData("formopt3", "audioac3", "out.mkv", "h264|1920|1080 ac3", "hstack", "1280x720", "60000/1001")>
    <InlineData("formopt4", "audiomp3", "out.avi", "h264|1920|1080 mp3", "hstack", "1920x1080", "24000/1001")>
    <InlineData("formopt5", "audiopcm", "out.avi", "h264|1920|1080 pcm_s16le", "vstack", "1920x1080", "24000/1001")>
    Public Sub CombinedFormatsPutTheEyesTogether(format As String, audio As String, output As String, expected As String, stack As String, size As String, rate As String)
        Dim input = Media.Ssif(size, rate, True)
        Using program = Prepare(input, "out.xxx", format)
            program.OnUi(Sub() program.Control(Of RadioButton)(audio).Checked = True)
            Convert(program)
            Assert.Equal(expected, Streams(Path.Combine(outputFolder, output)))
            ' A PSNR between 20 and 100 dB shows the output's frames resemble both eyes placed the
            ' way the stack puts them.
            Assert.InRange(LikeEyes(Path.Combine(outputFolder, output), input, stack), 20, 100)
            ' Equal decoded frame counts show no frames were dropped or doubled in the combined
            ' file.
            Assert.Equal(VideoValue(input, "nb_read_frames"), VideoValue(Path.Combine(outputFolder, output), "nb_read_frames"))
        End Using
    End Sub

    <Fact>
    Public Sub StartChecksTheChoicesFirst()
        Using program = Prepare(Media.Ssif("1920x1080", "24000/1001", False), "out.xxx", "formopt1")
            ' Each call writes an empty marker.txt, clicks Start and answers No. It then requires
            ' the marker to still exist; "a bat ran" is the failure text if it has gone.
            Dim stopsWith = Sub(message As String)
                                File.WriteAllText("marker.txt", "")
                                program.Click("btnStart")
                                Assert.StartsWith(message, program.Answer(DialogResult.No))
                                program.WaitIdle()
                                Assert.True(File.Exists("marker.txt"), "a bat ran")
                            End Sub
            ' "41" is above 40, "0" below 1 and "fast" not a number, and each one gives the range
            ' message.
            For Each bitrate In {"41", "0", "fast"}
                program.OnUi(Sub() program.Control(Of TextBox)("manubitr").Text = bitrate)
                stopsWith("Please enter a valid bitrate (1-40)")
            Next
            ' 12.5 lies within 1 to 40 but is not whole, so a different message is expected.
            program.OnUi(Sub() program.Control(Of TextBox)("manubitr").Text = "12.5")
            stopsWith("Please enter whole numbers only")
            program.OnUi(Sub()
                             program.Control(Of RadioButton)("bitropt3").Checked = True
                             ' Index 2 of the list (23.976, 24, 25, ...) is 25, which clashes with
                             ' the input's 24000/1001.
                             program.Control(Of ComboBox)("cmbFrmRt").SelectedIndex = 2
                         End Sub)
            stopsWith("HD1080 content usually has a frame rate of 24000/1001. You have selected 25 fps.")
        End Using

        ' No output chosen: Yes writes the results into the program's folder, video only here.
        Using program = Prepare(Media.Ssif("1920x1080", "24000/1001", False), Nothing, "formopt1")
            program.Click("btnStart")
            ' Yes to the missing-output question carries on, and the results go to the current
            ' folder, which is the program's folder.
            Assert.StartsWith("No output directory selected", program.Answer(DialogResult.Yes))
            Assert.StartsWith("Conversion complete.", program.Answer(DialogResult.No, 600))
            program.WaitIdle()
            ' The input has no audio, so neither file has an audio stream.
            Assert.Equal("h264|1920|1080", Streams("left.mkv"))
            Assert.Equal("h264|1920|1080", Streams("right.mkv"))
            ' Here the intermediate left_f.h264 is left in the program's folder.
            Assert.True(File.Exists("left_f.h264"))
        End Using
    End Sub
End Class
