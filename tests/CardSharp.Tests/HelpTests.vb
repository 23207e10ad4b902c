''' <summary>
''' Checks the main form's Help and Exit commands: the rules page, the general help file opened in
''' an external viewer, the About box, and closing the program. For the help check, a shell script
''' is written as the viewer, MONO_HELP_VIEWER is pointed at it, and the test polls for the file the
''' script writes, because the viewer runs as a separate process.
''' </summary>
Public Class HelpTests

    <Fact>
    Public Sub HelpShowsRulesGeneralHelpAndAbout()
        Dim frm As MainForm = StartMainForm("<CurrentGameId>Klaberjass</CurrentGameId>")
        Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath, IO.Path.GetRandomFileName)
        Try
            ClickMenu(frm, "mnuHelpRules")
            Assert.Contains("Rules of Klaberjass", PageText(frm))
            Assert.True(CBool(Member(frm, "pModalDisplay")))
            ' General Help opens CardSharp.chm in the viewer that MONO_HELP_VIEWER names.
            IO.Directory.CreateDirectory(folder)
            Dim viewer As String = IO.Path.Combine(folder, "viewer")
            Dim shown As String = IO.Path.Combine(folder, "shown")
            ' The script writes its first argument, the help file path, into the shown file.
            IO.File.WriteAllText(viewer, "#!/bin/sh" & vbLf & "echo ""$1"" > " & shown & vbLf)
            Process.Start("chmod", "+x " & viewer).WaitForExit()
            Environment.SetEnvironmentVariable("MONO_HELP_VIEWER", viewer)
            ClickMenu(frm, "mnuHelpGen")
            ' Polls up to 100 times at 50 ms apart, about five seconds, until the script has
            ' written a nonempty file.
            For i As Integer = 1 To 100
                If IO.File.Exists(shown) AndAlso IO.File.ReadAllText(shown).Length Then Exit For
                Threading.Thread.Sleep(50)
            Next
            Assert.Equal(IO.Path.Combine(AppFolder, "CardSharp.chm"), IO.File.ReadAllText(shown).Trim)
            Dim release As String = "", licence As String = ""
            AnswerDialogs(Sub() ClickMenu(frm, "mnuHelpAbout"),
                          Sub(about)
                              release = CType(Member(about, "labRelease"), Label).Text
                              licence = CType(Member(about, "labLicence"), Label).Text
                              CType(Member(about, "btnOK"), Button).PerformClick()
                          End Sub)
            Assert.Equal("2.1", release)
            Assert.Equal("(Unlicensed)", licence)
        Finally
            ' The variable is cleared in Finally, so later tests do not launch the script.
            Environment.SetEnvironmentVariable("MONO_HELP_VIEWER", Nothing)
            frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ExitClosesTheProgram()
        Dim frm As MainForm = StartMainForm()
        ClickMenu(frm, "mnuFileExit")
        Assert.True(frm.IsDisposed)
    End Sub
End Class
