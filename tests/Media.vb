Imports System.IO

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Input files made with ffmpeg's lavfi sources in a folder of the tests' own: two h264 video
''' streams for the eyes and, where asked, an AC3 and a DTS track, a few frames long.
''' </summary>
Friend Module Media

    Public ReadOnly folder As String = Path.Combine(Path.GetTempPath(), "ssif-tests")

    ''' <summary>A 3D file of the given size and rate (e.g. "1920x1080", "24000/1001").</summary>
    Public Function Ssif(size As String, rate As String, withAudio As Boolean) As String
        Dim name = Path.Combine(folder, size & "-" & rate.Replace("/", "_") & If(withAudio, "-audio", "") & ".ssif")
        If Not File.Exists(name) Then
            Directory.CreateDirectory(folder)
            Dim eyes = "-f lavfi -i testsrc=size=" & size & ":rate=" & rate & " -f lavfi -i testsrc2=size=" & size & ":rate=" & rate
            Dim sound = " -f lavfi -i sine=frequency=440:sample_rate=48000 -f lavfi -i sine=frequency=880:sample_rate=48000"
            Dim maps = " -map 0:v -map 1:v -c:v libx264 -preset ultrafast"
            Dim audio = " -map 2:a -map 3:a -c:a:0 ac3 -ac:a:0 6 -c:a:1 dts -strict -2 -ac:a:1 2"
            Run("ffmpeg", "-v error -y " & eyes & If(withAudio, sound, "") & maps & If(withAudio, audio, "") & " -t 0.5 -f mpegts """ & name & """")
        End If
        Return name
    End Function

    ''' <summary>A file that is no video at all.</summary>
    Public Function Unreadable() As String
        Directory.CreateDirectory(folder)
        Dim name = Path.Combine(folder, "unreadable.ssif")
        File.WriteAllText(name, "not a video")
        Return name
    End Function

    ''' <summary>Writes a shell script that can be run, made of the given lines.</summary>
    Public Sub WriteScript(name As String, lines As String)
        File.WriteAllText(name, "#!/bin/sh" & vbLf & lines & vbLf)
        Run("chmod", "+x """ & name & """")
    End Sub

    ''' <summary>Runs a program and returns what it printed.</summary>
    Public Function Run(program As String, arguments As String) As String
        Dim info As New ProcessStartInfo(program, arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using proc = Process.Start(info)
            Dim output = proc.StandardOutput.ReadToEnd()
            proc.WaitForExit()
            Return output
        End Using
    End Function
End Module
