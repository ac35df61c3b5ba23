''' <summary>The form as the program starts it, the rules between its options, and the donate picture.</summary>
Public Class FormTests

    <Fact>
    Public Sub StartsWithItsLayoutAndDefaults()
        ' The constructor waits up to 30 s for Form1 to appear before any control is read.
        Using program As New ProgramUnderTest()
            ' All reads run in one OnUi call, so they happen on the UI thread.
            program.OnUi(Sub()
                             Assert.Equal("23.976", program.Control(Of ComboBox)("cmbFrmRt").Text)
                             ' The order matters: index 2, "25", is what
                             ' StartChecksTheChoicesFirst selects to get the frame-rate warning.
                             Assert.Equal({"23.976", "24", "25", "29.97", "30", "59.94"}, program.Control(Of ComboBox)("cmbFrmRt").Items.Cast(Of String)())
                             Assert.True(program.Control(Of RadioButton)("formopt1").Checked)
                             Assert.True(program.Control(Of RadioButton)("bitropt3").Checked)
                             Assert.True(program.Control(Of RadioButton)("resopt01").Checked)
                             Assert.True(program.Control(Of RadioButton)("audioac3").Checked)
                             Assert.NotNull(program.Form.BackgroundImage)
                             Assert.NotNull(program.Control(Of PictureBox)("PictureBox1").Image)
                             Assert.NotNull(program.Control(Of PictureBox)("PictureBox3").Image)
                             ' Only the first character is checked: by default the location box
                             ' text starts with a space.
                             Assert.Equal(" ", program.Control(Of TextBox)("SSIFLoca").Text.Substring(0, 1))
                         End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub OptionsFollowEachOther()
        Using program As New ProgramUnderTest()
            program.OnUi(Sub()
                             ' audio is a small lookup of radio buttons by name, used for the
                             ' audio choices below.
                             Dim audio = Function(name As String) program.Control(Of RadioButton)(name)
                             ' Each format sets the audio: formopt2 picks pcm and disables ac3,
                             ' formopt4 picks mp3, formopt3 picks ac3 and disables mp3, and
                             ' formopt5 picks mp3.
                             program.Control(Of RadioButton)("formopt2").Checked = True
                             Assert.True(audio("audiopcm").Checked)
                             Assert.False(audio("audioac3").Enabled)
                             program.Control(Of RadioButton)("formopt4").Checked = True
                             Assert.True(audio("audiomp3").Checked)
                             program.Control(Of RadioButton)("formopt3").Checked = True
                             Assert.True(audio("audioac3").Checked)
                             Assert.False(audio("audiomp3").Enabled)
                             program.Control(Of RadioButton)("formopt5").Checked = True
                             Assert.True(audio("audiomp3").Checked)

                             ' bitropt5 moves the format back to formopt1 and disables formopt2,
                             ' formopt4 and formopt5.
                             program.Control(Of RadioButton)("bitropt5").Checked = True
                             Assert.True(program.Control(Of RadioButton)("formopt1").Checked)
                             Assert.False(program.Control(Of RadioButton)("formopt2").Enabled)
                             Assert.False(program.Control(Of RadioButton)("formopt4").Enabled)
                             Assert.False(program.Control(Of RadioButton)("formopt5").Enabled)

                             ' Typing a manual bitrate selects bitropt4 and enables formopt2
                             ' again.
                             program.Control(Of TextBox)("manubitr").Text = "12"
                             Assert.True(program.Control(Of RadioButton)("bitropt4").Checked)
                             Assert.True(program.Control(Of RadioButton)("formopt2").Enabled)
                         End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub DonatePictureHandsTheAddressToTheBrowser()
        Dim browser = IO.Path.Combine(Media.folder, "browser.sh")
        Dim opened = IO.Path.Combine(Media.folder, "browser.txt")
        IO.Directory.CreateDirectory(Media.folder)
        ' The old result is removed first, so the wait below cannot pass on a previous run's file.
        IO.File.Delete(opened)
        ' The script writes its first argument, with no newline added, into browser.txt.
        Media.WriteScript(browser, "printf '%s' ""$1"" > '" & opened & "'")
        ' The variable is set before the program starts, so the program and anything it launches
        ' inherit it.
        Environment.SetEnvironmentVariable("BROWSER", browser)
        Using program As New ProgramUnderTest()
            ' OnClick is protected on Control, so reflection calls it to raise the picture box's
            ' Click as a user click would.
            program.OnUi(Sub() GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(program.Control(Of PictureBox)("PictureBox1"), {EventArgs.Empty}))
            ' The script runs in its own process, so the test polls up to 30 s for a non-empty
            ' file.
            ProgramUnderTest.WaitUntil(Function() IO.File.Exists(opened) AndAlso New IO.FileInfo(opened).Length > 0, 30)
            ' The whole donation address has to arrive unchanged as the single first argument.
            Assert.Equal("https://www.paypal.com/cgi-bin/webscr?cmd=_donations&business=donations@mail.example&lc=GB&item_name=Donation&no_note=0&currency_code=GBP&bn=PP-DonationsBF:btn_donateCC_LG.gif:NonHostedGuest", IO.File.ReadAllText(opened))
            ' The form stays visible after the address is handed over.
            Assert.True(program.OnUi(Function() program.Form.Visible))
        End Using
    End Sub
End Class
