''' <summary>
''' Drives the General and Game Preferences dialogs as a user would, then checks that each change
''' takes effect at once or after a restart of MainForm. Restarting with Nothing keeps the Prefs.xml
''' the dialogs wrote, so the second form reads only what was saved. The speech test puts a script
''' named espeak-ng first on PATH to record each call's arguments. The recorded lines show that
''' every computer seat speaks its bid with the English voice.
''' </summary>
Public Class PreferenceTests

    <Fact>
    Public Sub GeneralPreferencesTakeEffectAndSurviveARestart()
        ' The field is reset here because only ChangeEverything sets it, while the Options dialog
        ' is open.
        firstVoiceTestable = False
        Dim charFile As String = IO.Path.Combine(AppFolder, "Chars", "Anne.xml")
        ' Pressing OK writes the chosen voice into this character file, so the original text is
        ' kept for the Finally block to put back.
        Dim character As String = IO.File.ReadAllText(charFile)
        Dim frm As MainForm = StartMainForm("<CurrentGameId>Spades</CurrentGameId>")
        Try
            Dim messages As List(Of String) = AnswerDialogs(Sub() ClickMenu(frm, "mnuGenPref"), AddressOf ChangeEverything)
            ' Both notices come from the single OK, and they must arrive in this order.
            Assert.Equal({"Card backs will change on next hand", "Card size will change on program restart"}, messages.ToArray)
            Assert.True(firstVoiceTestable)
            Assert.Equal(Color.Navy, CType(Member(frm, "Table"), Panel).BackColor)
            Assert.Equal("Ann", CType(Engine(frm).Player(1).UICaption, Label).Text)
            frm.Close()
            frm = StartMainForm(Nothing)
            Assert.Equal("Ann", Member(frm, "myName"))
            Assert.False(CBool(Member(frm, "EnableSound")))
            Assert.True(CBool(Member(frm, "EnableSpeech")))
            Assert.False(CBool(Member(frm, "ShowPlayerImages")))
            Assert.Equal(7S, Member(frm, "BidSpeed"))
            Assert.Equal(-3S, Member(frm, "CardPlaySpeed"))
            ' A colour read back from the file is compared as ARGB, since it is not the named
            ' Color.Navy that Assert.Equal on Color would require.
            Assert.Equal(Color.Navy.ToArgb, CType(Member(frm, "Table"), Panel).BackColor.ToArgb)
            Assert.Equal(1S, Member(frm, "selectedBack"))
            ' Small card size shows only after the restart, as the second message says, and gives
            ' a card width of 72.
            Assert.Equal(72S, Engine(frm).Deck.CardWidth)
            ' The character's voice and speed are written into its definition.
            Dim tts As Xml.XmlElement = CType(New Xml.XmlDocument With {.InnerXml = IO.File.ReadAllText(charFile)}.SelectSingleNode("//TTS"), Xml.XmlElement)
            Assert.Contains("Scotland", tts.GetAttribute("voice"))
            Assert.Equal("4", tts.GetAttribute("speed"))
        Finally
            frm.Close()
            IO.File.WriteAllText(charFile, character)
        End Try
    End Sub

    ''' <summary>
    ''' Whether the Characters tab opened with the first character's voice ready to test.
    ''' </summary>
    Private firstVoiceTestable As Boolean

    Private Sub ChangeEverything(ByVal options As Form)
        Dim control As Func(Of String, Object) = Function(name) Member(options, name)
        CType(control("tMyName"), TextBox).Text = "Ann"
        CType(control("cbEnableSound"), CheckBox).Checked = False
        CType(control("cbEnableSpeech"), CheckBox).Checked = True
        CType(control("cbShowPlayers"), CheckBox).Checked = False
        CType(control("slideBidSpeed"), TrackBar).Value = 7
        CType(control("slideCardSpeed"), TrackBar).Value = -3
        Dim tabs As TabControl = CType(control("TabControl"), TabControl)
        ' A plain colour for the table, as the colour dialog leaves it.
        tabs.SelectedTab = CType(control("tabTable"), TabPage)
        ' Setting SelectedTab raises no Click, so the tab's handler is called directly to fill
        ' that tab's controls.
        CallPrivate(options, "TabControl_Click", tabs, EventArgs.Empty)
        CType(control("lstTextures"), ListBox).SelectedIndex = 0
        CType(options, frmOptions).TableBackColor = Color.Navy
        tabs.SelectedTab = CType(control("tabCards"), TabPage)
        ' One press moves to the next back, which the restart reads as selectedBack 1.
        CType(control("btnNextBack"), Button).PerformClick()
        CType(control("rbSizeSmall"), RadioButton).Checked = True
        tabs.SelectedTab = CType(control("tabPlayers"), TabPage)
        CallPrivate(options, "TabControl_Click", tabs, EventArgs.Empty)
        ' The button is read before Anne is selected, so it records the Characters tab as it
        ' opened.
        firstVoiceTestable = CType(control("btnSpeechTest"), Button).Enabled
        For Each item As ListViewItem In CType(control("lvPlayers"), ListView).Items
            ' Only Anne is selected, so the voice and speed below are stored for her alone.
            item.Selected = (item.Text = "Anne")
        Next
        Dim voices As ComboBox = CType(control("cbVoices"), ComboBox)
        For Each voice As String In voices.Items
            ' If several voices mention Scotland, the last one listed stays selected.
            If voice.Contains("Scotland") Then voices.SelectedItem = voice
        Next
        CType(control("slideSpeed"), TrackBar).Value = 4
        CType(control("btnOK"), Button).PerformClick()
    End Sub

    <Fact>
    Public Sub GamePreferencesRenameAndReAvatarTheComputerSeats()
        Dim frm As MainForm = StartMainForm("<CurrentGameId>Spades</CurrentGameId><Speed cardplay='10' bid='10'/>")
        Try
            AnswerDialogs(Sub() ClickMenu(frm, "mnuGamePref"),
                          Sub(pick)
                              Dim seats As ListView = CType(Member(pick, "lvPlayers"), ListView)
                              seats.Items(0).Selected = True
                              ' The edit is handed straight to the handler, because no label edit
                              ' was started. Item 0 is the seat that shows up as Player 2.
                              CallPrivate(pick, "lvPlayers_AfterLabelEdit", seats, New LabelEditEventArgs(0, "Zed"))
                              CType(Member(pick, "lbChars"), ListBox).SelectedItem = "Carol"
                              CType(Member(pick, "btnOK"), Button).PerformClick()
                          End Sub)
            Assert.Equal("Zed", CType(Engine(frm).Player(2).UICaption, Label).Text)
            ' They outlast a General Preferences save and a switch to another game and back.
            AnswerDialogs(Sub() ClickMenu(frm, "mnuGenPref"), Sub(options) CType(Member(options, "btnOK"), Button).PerformClick())
            For Each game As String In {"Klaberjass", "Spades"}
                ' The Yes reply answers any message box that opens while switching games.
                AnswerDialogs(Sub() ClickMenu(frm, "mnuFileOpen"),
                              Sub(dialog)
                                  CType(Member(dialog, "lstGames"), ListBox).SelectedItem = game
                                  CType(Member(dialog, "btnPlay"), Button).PerformClick()
                              End Sub, reply:="Yes")
            Next
            Assert.Equal("Zed", Engine(frm).Player(2).Id)
            frm.Close()
            ' The renamed seat and its avatar must come back from the saved preferences.
            frm = StartMainForm(Nothing)
            Assert.Equal("Zed", Engine(frm).Player(2).Id)
            Assert.Equal("Carol", Engine(frm).Player(2).Avatar)
        Finally
            frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub WithSpeechOnTheComputerSeatsSayTheirBids()
        Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath, IO.Path.GetRandomFileName)
        Dim path As String = Environment.GetEnvironmentVariable("PATH")
        IO.Directory.CreateDirectory(folder)
        Dim said As String = IO.Path.Combine(folder, "said")
        Dim espeak As String = IO.Path.Combine(folder, "espeak-ng")
        ' The script appends its arguments to said, then runs the real espeak-ng so speech still
        ' plays.
        IO.File.WriteAllText(espeak, "#!/bin/sh" & vbLf & "echo ""$@"" >> " & said & vbLf & "exec /usr/bin/espeak-ng ""$@""" & vbLf)
        Process.Start("chmod", "+x " & espeak).WaitForExit()
        ' Putting the folder first on PATH makes the program find this script before the real
        ' espeak-ng.
        Environment.SetEnvironmentVariable("PATH", folder & ":" & path)
        Dim frm As MainForm = StartMainForm("<CurrentGameId>Spades</CurrentGameId><Speed cardplay='10' bid='10'/><Audio sound='True' speech='True'/>")
        Try
            Dim ce As CardEngine = Engine(frm)
            ClickMenu(frm, "mnuActNewGame")
            ' By the time the menu click returns, the three computer seats have already bid, so
            ' their calls are in the file.
            Dim lines() As String = IO.File.ReadAllLines(said)
            ' In English: espeak-ng's voice file of English (Great Britain).
            For seat As Short = 2 To 4
                Assert.Contains(lines, Function(line) line.EndsWith(" -v gmw/en " & ce.Player(seat).LastBid))
            Next
        Finally
            ' PATH is restored first so later tests find the real espeak-ng.
            Environment.SetEnvironmentVariable("PATH", path)
            frm.Close()
        End Try
    End Sub
End Class
