''' <summary>
''' Drives MainForm through its menus, toolbar and file dialogs. It checks the view toggles, and
''' checks that a saved game comes back on a fresh start. Each save test closes the form after
''' saving and starts a new one, so whatever appears after loading can only have come from the .csg
''' file. Files are picked by ChooseFile, which fills and submits the form's own dialog through
''' private fields of FileDialog.
''' </summary>
Public Class ViewAndFileTests

    <Fact>
    Public Sub ViewMenusShowScoresCardPlayAllCardsAndToolbar()
        Dim frm As MainForm = StartTable("Spades")
        Try
            Dim ce As CardEngine = Engine(frm)
            Dim scores As Panel = CType(Member(frm, "panScores"), Panel)
            Assert.True(scores.Visible)
            ClickMenu(frm, "mnuViewScores")
            Assert.False(scores.Visible)
            ' The toolbar button toggles the same panel that the menu hid.
            ClickToolbar(frm, "tbScores")
            Assert.True(scores.Visible)
            ' Card Play shows the finished tricks, a row each, from TrickHistory.htm.
            ClickLegalCard(frm)
            ClickMenu(frm, "mnuViewTricks")
            Dim faces As String = ""
            For seat As Short = 1 To 4
                faces &= ce.Player(seat).CardThisTrick.Face & " "
            Next
            Assert.Contains("Cards played", PageText(frm))
            ' The faces are joined in seat order 1 to 4 with a trailing space, and they must
            ' appear as a whole line of the page.
            Assert.Contains(vbLf & faces & vbLf, PageText(frm))
            ' All Cards turns the computer hands face up.
            Dim cards() As Bitmap = CType(Member(frm, "bmCards"), Bitmap())
            Dim card As PlayingCard = ce.Player(2).CardsInHand(0)
            ' Before the toggle, a computer card shows bmCards slot 0. After All Cards it shows
            ' the slot at its own Number.
            Assert.Same(cards(0), CType(card.UIObj, PictureBox).Image)
            ClickMenu(frm, "mnuViewAllCards")
            Assert.Same(cards(card.Number), CType(card.UIObj, PictureBox).Image)
            ClickMenu(frm, "mnuViewToolbar")
            Assert.False(CType(Member(frm, "ToolBar"), ToolBar).Visible)
        Finally
            frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub SavedGameLoadsIntoItsOwnGameOnly()
        Dim file As String = IO.Path.Combine(AppFolder, "Saved Games", "test.csg")
        ' Deleting first means the Exists check below can only pass for this save.
        IO.File.Delete(file)
        Dim frm As MainForm = StartTable("Spades")
        Dim dealt As String
        Try
            Dim ce As CardEngine = Engine(frm)
            ' An unusual score lets the loaded game be told apart from a fresh deal.
            ce.Player(2).Score = 120
            dealt = GameTable.Names(ce.Player(1).CardsDealt)
            AnswerDialogs(Sub() ClickMenu(frm, "mnuFileSave"), Sub(dialog) ChooseFile(frm, "SaveFileDialog", file))
            Assert.True(IO.File.Exists(file))
        Finally
            frm.Close()
        End Try
        ' A new start loads it: the same cards and scores, bidding again.
        frm = StartMainForm("<CurrentGameId>Spades</CurrentGameId><Speed cardplay='10' bid='10'/>")
        Try
            Dim ce As CardEngine = Engine(frm)
            AnswerDialogs(Sub() ClickMenu(frm, "mnuFileLoad"), Sub(dialog) ChooseFile(frm, "OpenFileDialog", file))
            Assert.Equal(120S, ce.Player(2).Score)
            ' The saved game reloads before any play, so the dealt cards are all still in hand.
            Assert.Equal(dealt, GameTable.Names(ce.Player(1).CardsInHand))
            Assert.Equal(CardEngine.WaitFor.Bid, ce.WaitingFor)
            ' The loaded game is a game in progress: it can be saved, and New asks first.
            Assert.True(CType(Member(frm, "mnuFileSave"), MenuItem).Enabled)
            ' AnswerDialogs returns the texts of the message boxes it answered. Answering No keeps
            ' the loaded game.
            Assert.Equal({"OK to abort current game?"}, AnswerDialogs(Sub() ClickMenu(frm, "mnuActNewGame"), reply:="No").ToArray)
        Finally
            frm.Close()
        End Try
        frm = StartMainForm("<CurrentGameId>Klaberjass</CurrentGameId>")
        Try
            Dim refused As List(Of String) = AnswerDialogs(Sub() ClickMenu(frm, "mnuFileLoad"), Sub(dialog) ChooseFile(frm, "OpenFileDialog", file))
            ' A Spades file is refused when Klaberjass is current, with exactly this one message.
            Assert.Equal({"Saved game not for Klaberjass"}, refused.ToArray)
        Finally
            frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub KlaberjassSavedAfterTheFullDealLoadsItsOwnHands()
        Dim file As String = IO.Path.Combine(AppFolder, "Saved Games", "klaberjass.csg")
        IO.File.Delete(file)
        Dim frm As MainForm = StartTable("Klaberjass")
        Dim hands As New List(Of String)
        Try
            Dim ce As CardEngine = Engine(frm)
            For seat As Short = 1 To 4
                hands.Add(GameTable.Names(ce.Player(seat).CardsDealt))
            Next
            AnswerDialogs(Sub() ClickMenu(frm, "mnuFileSave"), Sub(dialog) ChooseFile(frm, "SaveFileDialog", file))
        Finally
            frm.Close()
        End Try
        ' A new start deals the saved five cards and, after the bidding, the saved three.
        frm = StartMainForm(Nothing)
        Try
            Dim ce As CardEngine = Engine(frm)
            ' With no preferences given, loading shows no message box at all.
            Assert.Empty(AnswerDialogs(Sub() ClickMenu(frm, "mnuFileLoad"), Sub(dialog) ChooseFile(frm, "OpenFileDialog", file)))
            ' Klaberjass deals its last three cards only after bidding, so play runs on until
            ' bidding is over before the full hands are compared.
            PlayUntil(frm, Function() ce.WaitingFor <> CardEngine.WaitFor.Bid)
            For seat As Short = 1 To 4
                ' hands is zero-based, so seat 1 is entry 0.
                Assert.Equal(hands(seat - 1), GameTable.Names(ce.Player(seat).CardsDealt))
            Next
        Finally
            frm.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Types the file name into MainForm's open or save dialog and presses its button.
    ''' </summary>
    Private Sub ChooseFile(ByVal frm As MainForm, ByVal dialog As String, ByVal file As String)
        Dim fileDialog As FileDialog = CType(Member(frm, dialog), FileDialog)
        ' The full path is typed into the dialog's private file-name box.
        CType(GetType(FileDialog).GetField("fileNameComboBox", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(fileDialog), ComboBox).Text = file
        ' Clicking the private Open/Save button accepts the typed name as a user would.
        CType(GetType(FileDialog).GetField("openSaveButton", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(fileDialog), Button).PerformClick()
    End Sub
End Class
