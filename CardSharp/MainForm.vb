Imports ClassLibrary
Imports ClassLibrary.XMLFunctions
Imports CardSharpEngine
Imports System.Drawing.Text
Imports System.Xml

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    'licence stuff
    Private Const RELEASE As String = "2.1"
    Private Const domain As String = "www.vendor.example"
    Private Const AMP As Char = "&"
    Private Const PROD_NAME As String = "GALDEVIO CardSharp"
    WithEvents webForm As frmBrowser
    Dim lic As Licencing
    Dim licKey As String

    Friend trialVersion As Boolean = True

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Game engine that owns the deck, players and play; the form feeds it table size and clicks,
    ''' and it calls back through UI.
    ''' </summary>
    Private CE As New CardEngine
    ''' <summary>
    ''' Bridge between the engine and this form; its GameStarted and GameEnded events keep
    ''' gameInProgress current, which decides whether new-game requests ask before aborting.
    ''' </summary>
    Private WithEvents UI As New UIProxy
    Private SpecificGame As ISpecificGame
    ''' <summary>
    ''' True while a ShowBox message is up; card clicks are ignored then, and the next table click
    ''' clears it.
    ''' </summary>
    Private pModalDisplay As Boolean
    Private lastMessage As String
    ''' <summary>
    ''' Index 0 holds the chosen card back and 1 to 52 the faces, so PaintCard with card 0 shows a
    ''' face-down card.
    ''' </summary>
    Private bmCards(52) As Bitmap
    ''' <summary>
    ''' Sized from the card deck definition in CreateAllCards, so selectedBack must stay below its
    ''' length.
    ''' </summary>
    Private bmBack() As Bitmap
    Private selectedBack As Short
    Private gameInProgress As Boolean
    Private defFont As New Font("Microsoft Sans Serif", 9, FontStyle.Regular)
    ''' <summary>
    ''' Program folder with any trailing \bin part removed; every image, game, help and preferences
    ''' path is built from it.
    ''' </summary>
    Friend appPath As String

    ''' <summary>
    ''' An empty string means no game plug-in has been opened; StartNewGame and mnuGamePref test for
    ''' it.
    ''' </summary>
    Friend currentGameId As String = ""

    ''' <summary>
    ''' Scoreboard value labels for rows 1 to 4, filled by CreateScoreBoard; index 0 is not used.
    ''' </summary>
    Friend scoreThisHand(4) As Label
    Friend scoreTotal(4) As Label

    'preferences
    Friend myName As String
    ''' <summary>
    ''' Slider values copied to and from the options dialog and saved under the Speed element.
    ''' </summary>
    Friend CardPlaySpeed As Short
    Friend BidSpeed As Short
    Friend EnableSound As Boolean = True
    Friend EnableSpeech As Boolean = False
    Friend ShowPlayerImages As Boolean = True

    ''' <summary>
    ''' Setting True saves the status text and asks for a table click; setting False puts the text
    ''' back and hides ShowBox.
    ''' </summary>
    Friend Property InModalDisplay() As Boolean
        Get
            Return pModalDisplay
        End Get
        Set(ByVal value As Boolean)
            pModalDisplay = value

            If pModalDisplay Then
                lastMessage = StatusBar.Panels(0).Text
                StatusBar.Panels(0).Text = "Click table to continue"
            Else
                StatusBar.Panels(0).Text = lastMessage
                ShowBox.Visible = False
            End If

        End Set
    End Property

    ''' <summary>
    ''' The order matters: the engine is wired to this form and the table size before cards are
    ''' built, and LoadPreferences needs the back bitmaps from CreateAllCards and may open a game,
    ''' which needs the wired engine.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        appPath = ApplicationPath()

        Try
            UI.Form = Me
            UI.CardEngine = CE

            CE.TableWidth = Table.Width
            CE.TableHeight = Table.Height
            CE.UIProxy = UI

            ' Sets the deck's card size from the images; LoadPreferences afterwards may shrink it
            ' to the small size.
            CreateAllCards()

            ' Gives ShowBox a document, so ShowBrowserText can write plain text into its body
            ' before any other page has been loaded.
            ShowBox.Navigate("about:blank")
            LoadPreferences()
            LicCheck()

        Catch ex As Exception
            MsgBox("Error: " & ex.Message)
        End Try

    End Sub


    Private Sub MainForm_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        Application.Exit()
    End Sub

    '##### MENU/TOOLBAR #####

    Friend Sub SelectGame()
        ' pick new game

        ' confirm?
        If gameInProgress Then
            ' Aborting here also clears gameInProgress, so the StartNewGame reached through
            ' OpenNewCardGame does not ask a second time.
            Select Case MsgBox("OK to abort current game?", MsgBoxStyle.YesNo + MsgBoxStyle.Question)
                Case MsgBoxResult.Yes
                    CE.AbortGame()
                    gameInProgress = False
                Case Else
                    Exit Sub
            End Select
        End If

        Dim frm As New frmGameSelect
        frm.ShowDialog(Me)
        If frm.accept Then
            ' Saving straight away stores the new CurrentGameId, so the same game is reopened at
            ' the next start.
            OpenNewCardGame(frm.SelectedGame, True)
            SavePreferences()
        End If

    End Sub

#Region "Card functions"

    ''' <summary>
    ''' Builds a hidden card control on the table; the card number is kept in its Text so Card_Click
    ''' can send that number to the engine.
    ''' </summary>
    Public Function CreateCard(ByVal cardNo As Short) As PictureBox
        ' create and add a new picturebox for a playing card

        Dim newCard As New System.Windows.Forms.PictureBox
        With newCard
            .Location = New System.Drawing.Point(10, 10)
            .Size = New System.Drawing.Size(CE.Deck.CardWidth, CE.Deck.CardHeight)
            .BackColor = System.Drawing.Color.Transparent
            .Text = cardNo.ToString
            .Visible = False
            ' At width 100 the bitmaps are used at their own size; the 72 by 101 small size
            ' stretches them to fit instead.
            If CE.Deck.CardWidth = 100 Then
                .SizeMode = PictureBoxSizeMode.AutoSize
            Else
                .Size = New System.Drawing.Size(CE.Deck.CardWidth, CE.Deck.CardHeight)
                .SizeMode = PictureBoxSizeMode.StretchImage
            End If
            AddHandler .Click, AddressOf Card_Click
            Table.Controls.Add(newCard)
        End With
        Return newCard

    End Function

    Public Function CreateLabel() As Label

        Dim newLabel As New System.Windows.Forms.Label
        newLabel.Font = defFont
        With newLabel
            .Location = New System.Drawing.Point(0, 0)
            .Size = New System.Drawing.Size(50, 24)
            .BackColor = System.Drawing.Color.Transparent
            .TextAlign = ContentAlignment.MiddleCenter
            .Visible = True
            Table.Controls.Add(newLabel)
        End With
        Return newLabel

    End Function

    Public Function CreatePlayerImg() As PictureBox
        Dim newCard As New System.Windows.Forms.PictureBox
        With newCard
            .Location = New System.Drawing.Point(10, 10)
            .Size = New System.Drawing.Size(100, 100)
            .BackColor = System.Drawing.Color.Transparent
            .SizeMode = PictureBoxSizeMode.AutoSize
            .Visible = False
            Table.Controls.Add(newCard)
        End With
        Return newCard
    End Function

    ''' <summary>
    ''' Card number 0 paints the back, since bmCards(0) holds the selected back.
    ''' </summary>
    Public Sub PaintCard(ByRef pic As PictureBox, ByVal cardNo As Short)
        ' paint the face picture onto the given card

        pic.Image = bmCards(cardNo)
        pic.BringToFront()
        pic.Visible = True
    End Sub

    ''' <summary>
    ''' Draws a see-through wash (alpha 100 of 255) straight onto the control's surface, inset by
    ''' one pixel; this drawing is not kept, so a repaint of the card removes it.
    ''' </summary>
    Public Sub HighlightCard(ByRef pic As PictureBox, ByVal col As System.Drawing.Color)
        ' highlight the given card

        Dim g As Graphics = pic.CreateGraphics
        Dim b As New SolidBrush(Drawing.Color.FromArgb(100, col.R, col.G, col.B))
        g.FillRectangle(b, 1, 1, CE.Deck.CardWidth - 2, CE.Deck.CardHeight - 2)
        b.Dispose()
        g.Dispose()
    End Sub

    Private Sub Card_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' respond to card click

        If pModalDisplay Then
            Exit Sub
        End If

        Dim selPic As PictureBox = CType(sender, PictureBox)
        ' Reads back the card number that CreateCard stored in Text.
        Dim cardNo As Short = CType(selPic.Text, Short)

        CE.CardClicked(cardNo)
    End Sub

#End Region

    Private Sub UI_GameStarted() Handles UI.GameStarted
        gameInProgress = True
        ShowScoreboard(True)
    End Sub

    Private Sub UI_GameEnded() Handles UI.GameEnded
        gameInProgress = False
    End Sub

    Private Sub mnuFileOpen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileOpen.Click
        Me.SelectGame()
    End Sub

    Private Sub mnuFileLoad_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileLoad.Click
        LoadGame()
    End Sub

    Private Sub mnuFileSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileSave.Click
        SaveGame()
    End Sub

    Private Sub mnuFileExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileExit.Click
        Me.Close()
    End Sub

    Private Sub mnuActNewGame_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuActNewGame.Click
        Me.StartNewGame()
    End Sub

    Private Sub mnuActHint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuActHint.Click
        Try
            CE.Hint()
        Catch ex As Exception
            MsgBox("Error: " & ex.Message)
        End Try
    End Sub

    Private Sub mnuActNewHand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuActNewHand.Click

    End Sub

    Private Sub mnuActRestart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuActRestart.Click
        Try
            CE.RestartHand(True)
        Catch ex As Exception
            MsgBox("Error: " & ex.Message)
        End Try
    End Sub

    Private Sub mnuActTakeBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuActTakeBack.Click
        Try
            CE.RestartTrick()
        Catch ex As Exception
            MsgBox("Error: " & ex.Message)
        End Try
    End Sub

    Private Sub mnuActComputer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuActComputer.Click
        mnuActComputer.Checked = Not mnuActComputer.Checked
        CE.ComputerPlayAll(mnuActComputer.Checked)
    End Sub

    Private Sub mnuHelpRules_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpRules.Click
        ' For a game id G this gives appPath\Games\G\GRules.htm; the file: prefix makes
        ' ShowBrowserText navigate to it rather than treat it as text.
        Dim url As String = "file://" & appPath & "\Games\" & CE.GameId & "\" & CE.GameId & "Rules.htm"
        Me.ShowBrowserText(url, "full")
        ' Set after the page is shown so the next table click hides it again.
        Me.InModalDisplay = True
    End Sub

    Private Sub mnuRegister_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRegister.Click
        ' Kept in a WithEvents field so its RegistrationComplete event reaches
        ' webForm_RegistrationComplete.
        webForm = New frmBrowser
        webForm.Show(Me)
        webForm.Browser.Navigate("www.vendor.example/LicenseUser.aspx?product=CardSharp")
    End Sub

    Private Sub mnuHelpGen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuHelpGen.Click
        Dim helpFile As String = appPath & "\CardSharp.chm"
        Help.ShowHelp(Me, helpFile)
    End Sub

    Private Sub mnuWebSite_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuWebSite.Click
        LaunchURL("http://www.vendor.example")
    End Sub

    Private Sub mnuHelpAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpAbout.Click
        ' show about screen
        Dim frm As New frmAbout
        frm.ReleaseNo = RELEASE
        ' Shows only what follows the first bar in the key, e.g. "X|Y" shows "Y"; with no bar
        ' IndexOf is -1 and the whole key is shown.
        If licKey.Length Then
            Dim pos As Short = licKey.IndexOf("|")
            frm.labLicence.Text = licKey.Substring(pos + 1)
        End If
        frm.ShowDialog(Me)
    End Sub

    Private Sub mnuViewScores_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewScores.Click
        ' Passes the opposite of the current check mark, so each click toggles the menu, toolbar
        ' button and panel together.
        ShowScoreboard(Not mnuViewScores.Checked)
    End Sub

    Private Sub mnuViewAllCards_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewAllCards.Click
        mnuViewAllCards.Checked = Not mnuViewAllCards.Checked
        Try
            CE.ShowAllCards(mnuViewAllCards.Checked)
        Catch ex As Exception
            MsgBox("Error: " & ex.Message)
        End Try
    End Sub

    Private Sub mnuViewWinners_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewWinners.Click
        ' highlight exposed cards
        Dim pc As PlayingCard
        Dim p As Short
        ' Only hands whose cards are face up are marked, plus the cards already played to this
        ' trick: black for a winner, blue for a trump winner, red for a loser.
        For p = 1 To CE.NumberPlayers
            If CE.Player(p).ExposeCards Then
                For Each pc In CE.Player(p).CardsInHand
                    If pc.Status = CardStatus.Winner Then
                        HighlightCard(CType(pc.UIObj, PictureBox), Drawing.Color.Black)
                    ElseIf pc.Status = CardStatus.TrumpWinner Then
                        HighlightCard(CType(pc.UIObj, PictureBox), Drawing.Color.Blue)
                    ElseIf pc.Status = CardStatus.Loser Then
                        HighlightCard(CType(pc.UIObj, PictureBox), Drawing.Color.Red)
                    End If
                Next
            End If
        Next

        For Each pc In CE.CardsThisTrick
            If pc.Status = CardStatus.Winner Then
                HighlightCard(CType(pc.UIObj, PictureBox), Drawing.Color.Black)
            ElseIf pc.Status = CardStatus.TrumpWinner Then
                HighlightCard(CType(pc.UIObj, PictureBox), Drawing.Color.Blue)
            ElseIf pc.Status = CardStatus.Loser Then
                HighlightCard(CType(pc.UIObj, PictureBox), Drawing.Color.Red)
            End If
        Next

    End Sub

    Private Sub mnuViewToolbar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewToolbar.Click
        mnuViewToolbar.Checked = Not mnuViewToolbar.Checked
        Me.ToolBar.Visible = mnuViewToolbar.Checked
    End Sub

    Private Sub mnuViewAnal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewAnal.Click
        mnuViewAnal.Checked = Not mnuViewAnal.Checked
        Me.panSide.Visible = mnuViewAnal.Checked
        If panSide.Visible Then
            Splitter1.Visible = True
        Else
            ' With the side panel hidden the table is stretched back over the whole main panel.
            Table.Width = panMain.Width
            Splitter1.Visible = False
        End If
    End Sub

    Private Sub mnuViewTricks_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewTricks.Click
        Try
            CE.ShowTrickHistory()
        Catch ex As Exception
            MsgBox("Error: " & ex.Message)
        End Try
    End Sub

    Private Sub mnuGenPref_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuGenPref.Click
        Dim frm As New frmOptions
        frm.tMyName.Text = myName
        frm.cbEnableSound.Checked = EnableSound
        frm.cbEnableSpeech.Checked = EnableSpeech
        frm.cbShowPlayers.Checked = ShowPlayerImages
        frm.slideBidSpeed.Value = BidSpeed
        frm.slideCardSpeed.Value = CardPlaySpeed
        ' Table.Tag holds the background image file name, or an empty string when a plain colour
        ' is used.
        If Table.Tag <> "" Then
            frm.TableImg = CType(Table.Tag, String)
        Else
            frm.TableBackColor = Table.BackColor
        End If
        ' Card widths under 100 mean the small 72 by 101 size.
        frm.rbSizeSmall.Checked = CE.Deck.CardWidth < 100
        frm.selectedBack = selectedBack
        ' The dialog gets its own array of the same back bitmaps to choose from.
        ReDim frm.bmBack(bmBack.GetUpperBound(0))
        Dim ix As Short
        For ix = 0 To bmBack.GetUpperBound(0)
            frm.bmBack(ix) = bmBack(ix)
        Next
        frm.ShowDialog(Me)
        If frm.accept Then

            If myName <> frm.tMyName.Text Then
                myName = frm.tMyName.Text
                ' Player 1 is the user, so only that seat takes myName.
                CE.Player(1).UICaption.text = myName
            End If
            EnableSound = frm.cbEnableSound.Checked
            EnableSpeech = frm.cbEnableSpeech.Checked
            If ShowPlayerImages <> frm.cbShowPlayers.Checked Then
                ShowPlayerImages = frm.cbShowPlayers.Checked
                For ix = 1 To CE.NumberPlayers
                    CE.Player(ix).UIObj.Visible = ShowPlayerImages
                Next
            End If
            BidSpeed = frm.slideBidSpeed.Value
            CardPlaySpeed = frm.slideCardSpeed.Value

            ' background
            If frm.lstTextures.SelectedIndex = 0 Then
                Table.Tag = ""
                Table.BackgroundImage = Nothing
                Table.BackColor = frm.TableBackColor
            Else
                If Table.Tag <> frm.TableImg Then
                    Table.Tag = frm.TableImg
                    Table.BackgroundImage = Image.FromFile((appPath & "\Images\Table\" & Table.Tag).Replace("\", "/"))
                End If

            End If

            ' player images
            Dim itm As ListViewItem
            For Each itm In frm.lvPlayers.Items
                itm.Tag.Save()
            Next

            'flag change in settings
            If selectedBack <> frm.selectedBack Then
                selectedBack = frm.selectedBack
                ' Only the back bitmap in slot 0 changes; cards already painted keep the old back
                ' until they are painted again.
                bmCards(0) = bmBack(selectedBack)
                MsgBox("Card backs will change on next hand", MsgBoxStyle.Information)
            End If
            Dim sz As Size
            If frm.rbSizeStd.Checked Then
                sz = New Size(100, 140)
            Else
                sz = New Size(72, 101)
            End If
            ' Only the deck's stored size changes; card controls already made by CreateCard keep
            ' their old size.
            If sz.Width <> CE.Deck.CardWidth Then
                CE.Deck.CardWidth = sz.Width
                CE.Deck.CardHeight = sz.Height
                MsgBox("Card size will change on program restart", MsgBoxStyle.Information)
            End If

            Me.SavePreferences()
        End If
    End Sub

    Private Sub mnuGamePref_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuGamePref.Click
        ' Needs an open game, because the dialog lists its players.
        If currentGameId = "" Then Exit Sub
        Dim modified As Boolean
        Dim frm As New frmCharPick

        frm.NumPlayers = CE.NumberPlayers
        Dim ix As Short
        ' Seats 2 and up are the computer players; seat 1, the user, is edited in the general
        ' preferences.
        For ix = 2 To CE.NumberPlayers
            frm.PlayerName(ix) = CE.Player(ix).Id
            frm.CharName(ix) = CE.Player(ix).Avatar
        Next
        frm.ShowDialog(Me)
        If frm.Accept Then
            For ix = 2 To CE.NumberPlayers
                If CE.Player(ix).Id <> frm.PlayerName(ix) Then
                    CE.Player(ix).Id = frm.PlayerName(ix)
                    CE.Player(ix).UICaption.text = CE.Player(ix).Id
                    modified = True
                End If
                If CE.Player(ix).Avatar <> frm.CharName(ix) Then
                    CE.Player(ix).Avatar = frm.CharName(ix)
                    ' A new avatar is loaded from appPath\Chars\<avatar>.xml and shown even if
                    ' player images were turned off.
                    CE.Player(ix).UIObj.Load(appPath & "\Chars\" & CE.Player(ix).Avatar & ".xml")
                    CE.Player(ix).UIObj.Visible = True
                    modified = True
                End If
            Next
            If modified Then
                ' Writes names and avatars into Prefs.xml only when something changed.
                Me.SaveGamePrefs()
            End If
        End If
    End Sub


    Private Sub mnuBuyNow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBuyNow.Click
        LaunchURL("http://www.vendor.example/BuyCS.htm")
    End Sub

    '##### TABLE #####
    Private Sub Table_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Table.Click
        ' The first click after a message only clears it; the click is still passed on to the
        ' engine.
        If pModalDisplay Then
            InModalDisplay = False
        End If

        CE.TableClicked()
    End Sub

    Private Sub Table_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Table.Resize
        ' Skipped while minimised, when the table shrinks to nothing and would give the engine a
        ' zero size.
        If Me.WindowState = FormWindowState.Minimized Then Exit Sub
        If Not (CE Is Nothing) Then
            CE.TableWidth = Table.Width
            CE.TableHeight = Table.Height
            CE.RepositionObjects()

            'reposition scoreboard
            panScores.Size = New System.Drawing.Size(200, 128)
            ' Keeps the scoreboard 8 pixels in from the lower right corner; on the 499 by 462
            ' table this gives left 291 and top 326.
            panScores.Left = Table.Width - panScores.Width - 8
            panScores.Top = Table.Height - panScores.Height - 8
        End If
    End Sub

    '##### SHOWBOX #####

    Public Sub ShowBrowserText(ByVal txt As String, ByVal Position As String)

        With ShowBox
            ' An unknown position leaves the box's size and place as they were.
            Select Case Position.ToUpper
                Case "CENTER"
                    .Width = 350
                    .Height = 220
                    ' E.g. on a 499 by 462 table the 350 by 220 box gets top 231 - 110 + 10 = 131
                    ' and left 249.5 - 175 = 74.5, which the Int32 conversion rounds to 74.
                    .Top = CType(Table.Height / 2 - .Height / 2 + 10, Int32)
                    .Left = CType(Table.Width / 2 - .Width / 2, Int32)
                Case "FULL"
                    .Width = 600
                    If Table.Width < .Width Then
                        ' A table narrower than 600 gives a box 10 pixels narrower than the table,
                        ' e.g. 489 on a 499 table.
                        .Width = Table.Width - 10
                    End If
                    .Height = Table.Height - 20
                    .Top = 55
                    .Left = CType(Table.Width / 2 - .Width / 2, Int32)
                Case "BOTTOM_RIGHT"
                    .Width = 120
                    .Height = 150
                    .Top = StatusBar.Top - .Height - 10
                    .Left = Table.Width - .Width - 10
            End Select
        End With

        Dim url As String
        ' Three kinds of content: a file: URL is opened as it is, text with no angle bracket is
        ' plain text, and anything else is taken as HTML.
        If txt.StartsWith("file:") Then
            url = txt
            ShowBox.Navigate(url)
        ElseIf txt.IndexOf("<") < 0 Then
            ' Each line break becomes a paragraph, and the box is made shorter and moved down 20
            ' pixels for a short message.
            txt = txt.Replace(vbCrLf, "<p>")
            txt = "<div style='text-align:center;font-size:120%;margin-top:40px'>" & txt & "</div>"
            ShowBox.Height = 120
            ShowBox.Top += 20
            ' Written into the document already loaded, which is why the form loads about:blank at
            ' start.
            ShowBox.Document.body.innerHTML = txt
        Else
            ' HTML is written to temp.htm in the program folder and opened from there, so each
            ' call replaces that file.
            url = appPath & "\temp.htm"
            GenLib.PutFile(url, txt)
            ShowBox.Navigate(url)
        End If

        ShowBox.BringToFront()
        ShowBox.Visible = True

    End Sub

    ''' <summary>
    ''' Keeps the View menu check, the Scores toolbar button and the panel itself in step.
    ''' </summary>
    Private Sub ShowScoreboard(ByVal flag As Boolean)
        mnuViewScores.Checked = flag
        tbScores.Pushed = flag
        panScores.Visible = flag
    End Sub

    Private Sub ToolBar_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar.ButtonClick
        ' Buttons are told apart by the Tag strings set in the designer.
        Select Case e.Button.Tag
            Case "NewGame"
                StartNewGame()
            Case "LoadHand"
                mnuFileLoad_Click(sender, Nothing)
            Case "SaveHand"
                mnuFileSave_Click(sender, Nothing)
            Case "Hint"
                mnuActHint_Click(sender, Nothing)
            Case "Scores"
                ShowScoreboard(Not e.Button.Pushed)
            Case "Tricks"
                mnuViewTricks_Click(sender, Nothing)
            Case "Undo"
                mnuActTakeBack_Click(Nothing, Nothing)
            Case "Auto"
                mnuActComputer.Checked = e.Button.Pushed
                CE.ComputerPlayAll(e.Button.Pushed)
        End Select
    End Sub

    ''' <summary>
    ''' Links in the pages shown in ShowBox act as commands: the last backslash part of the URL
    ''' names the action, and the navigation is then cancelled.
    ''' </summary>
    Private Sub ShowBox_BeforeNavigate2(ByVal sender As Object, ByVal e As AxSHDocVw.DWebBrowserEvents2_BeforeNavigate2Event) Handles ShowBox.BeforeNavigate2
        Dim url As String = CType(e.uRL, String)
        ' Pages and XML files, including temp.htm and rules pages, are let through to load as
        ' normal.
        If InStr(UCase(url), ".HTM") Or InStr(UCase(url), ".XML") Then
            Exit Sub
        End If
        ' URLs with no backslash, such as about:blank or web addresses, also load as normal.
        If InStr(url, "\") = 0 Then
            Exit Sub
        End If

        Dim href() As String = Split(url, "\")
        ' E.g. a link resolved to C:\Games\Replay gives the command "Replay", which replays the
        ' hand without rebidding.
        Dim cmd As String = href(UBound(href))

        ' Hidden before the command runs, since the engine may show a new message in the box; a
        ' link answers a modal display, so cards can be clicked again.
        InModalDisplay = False
        Try
            Select Case cmd
                Case "ReplayBid"
                    CE.RestartHand(True)
                Case "Replay"
                    CE.RestartHand(False)
                Case "Scores"
                    CE.ShowScores(Nothing)
                Case Else
                    ' Any other command is handed to the engine to carry on play.
                    CE.ResumePlay(cmd)
            End Select
        Catch ex As Exception
            MsgBox("Error: " & ex.Message)
        End Try
        e.cancel = True
    End Sub

    Private Sub OpenNewCardGame(ByVal gameId As String, Optional ByVal start As Boolean = False)

        ' Spaces are dropped for file and type names, e.g. "Five Hundred" opens Games\Five
        ' Hundred\FiveHundred.dll and creates FiveHundred.FiveHundred.
        Dim gameName As String = gameId.Replace(" ", "")
        Dim dllPath As String = appPath & "\Games\" & gameId & "\" & gameName & ".dll"

        If Not IO.File.Exists(dllPath) Then
            ' Fallback for running from the source tree: the game's bin folder under the engine
            ' project beside the program folder.
            dllPath = appPath & "\..\CardSharpEngine\" & gameId & "\bin\" & gameName & ".dll"
        End If

        SpecificGame = Me.DynamicInstantiate(dllPath, gameName, gameName)
        If SpecificGame Is Nothing Then
            ' DynamicInstantiate returns Nothing on any load failure, so this message covers a
            ' missing file, missing type and failed creation.
            MsgBox("Unable to open " & gameId, MsgBoxStyle.Critical)
            Exit Sub
        End If

        ' hide table if showing
        Table.Visible = False
        ' Removes every card, label and player image of the previous game; the scoreboard panel
        ' also sits on the table and so is added back.
        Table.Controls.Clear()
        Table.Controls.Add(panScores)

        ' The game and engine are linked both ways before InitializeNewCardGame, and the
        ' scoreboard is built after it because it reads the players set up there.
        SpecificGame.CardEngine = CE
        CE.SpecificGame = SpecificGame
        CE.InitializeNewCardGame(gameId)
        CreateScoreBoard()

        Me.Text = "CardSharp - " & gameId
        currentGameId = gameId
        mnuHelpRules.Text = "Rules for " & gameId

        Table.Visible = True
        mnuFileLoad.Enabled = True
        ' Lets the table repaint before a new game is started.
        Application.DoEvents()
        If start Then Me.StartNewGame()

    End Sub

    Private Sub StartNewGame()
        ' With no game open, choosing one comes first; SelectGame starts it.
        If currentGameId = "" Then
            SelectGame()
            Exit Sub
        End If

        ' start new game if game doesn't exist

        If gameInProgress Then
            Select Case MsgBox("OK to abort current game?", MsgBoxStyle.YesNo + MsgBoxStyle.Question)
                Case MsgBoxResult.Yes
                    CE.AbortGame()
                Case Else
                    Exit Sub
            End Select
        End If
        ' These menus start disabled in the designer and stay so until a game has been started or
        ' loaded.
        mnuActions.Enabled = True
        mnuView.Enabled = True
        mnuFileSave.Enabled = True

        Try
            CE.StartNewGame(0)
        Catch ex As ApplicationException
            MsgBox("Error: " & ex.Message)
        Catch ex As Exception
            MsgBox("Error: " & ex.Message)
        End Try

    End Sub

    Private Sub CreateScoreBoard()

        ' start positions
        Dim thisY As Short = 29
        ' A partner number above 0 on player 1 means partnerships, shown one row per pair.
        Dim partner As Boolean = CE.Player(1).Partner > 0
        Dim cnt As Short

        If partner Then
            ' E.g. 4 players in pairs give 2 rows; each row names players ix and ix's partner.
            cnt = CE.NumberPlayers / 2
        Else
            cnt = CE.NumberPlayers
        End If

        Dim ix As Short
        panScores.Visible = False
        panScores.Controls.Clear()
        ' Each row holds three labels: name at x 5, this hand's score at x 89 and the total at x
        ' 144; the last two are kept in scoreThisHand and scoreTotal for the engine's updates.
        For ix = 1 To cnt
            Dim lab As New Label
            With lab
                .Left = 5
                .Top = thisY
                .Width = 90
                .BackColor = Color.Transparent
                .TextAlign = ContentAlignment.MiddleLeft
                .Font = defFont
                If partner Then
                    .Text = CE.Player(ix).Id & " + " & CE.Player(CE.Player(ix).Partner).Id
                Else
                    .Text = CE.Player(ix).Id
                End If
            End With
            panScores.Controls.Add(lab)

            lab = New Label
            With lab
                .Left = 89
                .Top = thisY
                .Width = 60
                .BackColor = Color.Transparent
                .TextAlign = ContentAlignment.MiddleRight
                .Font = defFont
            End With
            panScores.Controls.Add(lab)
            scoreThisHand(ix) = lab

            lab = New Label
            With lab
                .Left = 144
                .Top = thisY
                .Width = 50
                .BackColor = Color.Transparent
                .TextAlign = ContentAlignment.MiddleRight
                .Font = defFont
            End With
            panScores.Controls.Add(lab)
            scoreTotal(ix) = lab
            ' Rows step by label height plus one; with the default 23 pixel label height four rows
            ' end at 29 + 4 × 24 = 125, inside the 128 pixel panel.
            thisY += lab.Height + 1
        Next

        panScores.Size = New System.Drawing.Size(200, 128)
        panScores.Visible = True

    End Sub

    Private Sub LoadGame(Optional ByVal name As String = "")
        ' load saved game

        Dim xml As New XmlDocument

        ' get file name
        If name.Length Then
            ' A bare name with no drive colon is taken from the Saved Games folder with the .csg
            ' extension added.
            If name.IndexOf(":") < 0 Then
                name = appPath & "\Saved Games\" & name & ".csg"
            End If
        Else
            With OpenFileDialog
                .InitialDirectory = appPath & "\Saved Games"
                .Filter = "CardSharp saved games (*.csg)|*.csg"
                If .ShowDialog = DialogResult.Cancel Then Exit Sub
                name = .FileName
            End With
        End If

        Try

            xml.Load(name)
            Dim node As XmlElement = xml.DocumentElement.SelectSingleNode("Game")
            ' The saved game must belong to the game now open; a file from another game is
            ' refused.
            If GetAttrib(node, "id") <> CE.GameId Then
                MsgBox("Saved game not for " & CE.GameId, MsgBoxStyle.Exclamation)
                Exit Sub
            End If

            ' game info
            CE.CurrentDealer = GetNumAttrib(node, "dealer")
            Dim lastcard As String = GetAttrib(node, "lastcard")
            If lastcard.Length Then
                CE.LastCard = CE.Deck.GetCard(lastcard)
            End If

            Dim players As XmlNodeList = node.SelectNodes("Player")
            Dim player As XmlElement
            Dim ix As Short
            For Each player In players
                ' Each Player element sets totals by seat number; the current hand's score is
                ' zeroed because the hand is replayed.
                Dim pnum As Short = GetNumAttrib(player, "number")
                CE.Player(pnum).Score = GetNumAttrib(player, "score")
                CE.Player(pnum).ScoreOther = GetNumAttrib(player, "other")
                CE.Player(pnum).ScoreThisHand = 0

                ' cards dealt
                Dim hand As XmlElement = player.SelectSingleNode("Hand")
                If hand IsNot Nothing Then
                    ' The hand is a comma-separated list of card names, looked up in the deck.
                    Dim cards() As String = Split(hand.InnerText, ",")
                    CE.Player(pnum).CardsDealt.Clear()
                    For ix = 0 To UBound(cards)
                        CE.Player(pnum).CardsDealt.Add(CE.Deck.GetCard(cards(ix)))
                    Next
                End If
            Next

            ' cards undealt
            Dim undealt As XmlElement = node.SelectSingleNode("Deck")
            If undealt IsNot Nothing Then
                ' The whole dealing order of the shuffled deck, present once the deck had one.
                CE.Deck.SetShuffledDeck(undealt.InnerText)
            End If

            ' ui: the loaded game is a game in progress, as a started one is
            mnuActions.Enabled = True
            mnuView.Enabled = True
            mnuFileSave.Enabled = True
            gameInProgress = True

            ' now restart at last bidding
            CE.RestartHand(False)

        Catch ex As Exception
            MsgBox("Error: " & ex.Message)
        End Try

    End Sub

    Private Sub SaveGame(Optional ByVal name As String = "")
        ' save game as name or current

        Dim ix As Short
        Dim xml As New XmlDocument
        ' No name given means the user picks the file, with current.csg offered.
        If name = "" Then
            With SaveFileDialog
                .InitialDirectory = appPath & "\Saved Games"
                .FileName = "current.csg"
                .Filter = "CardSharp saved games (*.csg)|*.csg"
                If .ShowDialog = DialogResult.Cancel Then Exit Sub
                name = .FileName
            End With
        End If

        Dim xmlStr As String = "<CardSharpGame>"
        ' Written with single quotes for readability, then turned into double quotes before
        ' parsing; the layout matches what LoadGame reads.
        xmlStr += "<Game id='" & CE.GameId & "' dealer='" & CE.CurrentDealer & "' lastcard='" & CE.LastCard.Name & "'>"
        For ix = 1 To CE.NumberPlayers
            xmlStr += "<Player number='" & ix.ToString & "' score='" & CE.Player(ix).Score.ToString & "' other='" & CE.Player(ix).ScoreOther.ToString & "'>"
            ' The Hand element is left out for a player with no cards dealt, and LoadGame then
            ' keeps that player's hand as it is.
            If CE.Player(ix).CardsDealt.Count > 0 Then
                xmlStr += "<Hand>" & CE.Player(ix).GetCardsDealt & "</Hand>"
            End If
            xmlStr += "</Player>"
        Next
        ' The deck is kept even when all its cards are dealt, since a game that restarts from
        ' the deck deals the hand again from it.
        Dim deckOrder As String = CE.Deck.GetShuffledDeck
        If deckOrder.Length Then
            xmlStr += "<Deck>" & deckOrder & "</Deck>"
        End If
        xmlStr += "</Game></CardSharpGame>"

        Try
            xml.LoadXml(xmlStr.Replace("'", Chr(34)))
            xml.Save(name)
        Catch ex As Exception
            MsgBox("Error: " & ex.Message)
        End Try

    End Sub


    Private Function DynamicInstantiate(ByVal path As String, ByVal sNameSpace As String, ByVal sClassName As String) As Object
        ' A path without a drive colon that is not rooted is taken as relative to the running
        ' assembly's folder.
        If InStr(path, ":") = 0 And Not IO.Path.IsPathRooted(path) Then
            Dim root As String = IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.GetName.CodeBase())
            ' CodeBase is a file URI, and GetDirectoryName turns it into a string starting with
            ' "file:\"; Mid from 7 removes those six characters.
            If root.StartsWith("file:\") Then
                root = Mid(root, 7)
            End If
            path = root & "\" & path
        End If
        Dim objLib As System.Reflection.Assembly
        Dim objType As Type
        Dim objInstance As Object
        Try
            objLib = System.Reflection.Assembly.LoadFrom(path)
            ' The type is looked up as namespace dot class; OpenNewCardGame passes the same name
            ' for both.
            objType = objLib.GetType(sNameSpace & "." & sClassName) 'throws error if class not exists
            objInstance = objLib.CreateInstance(objType.FullName) 'throws error if cannot create instance
        Catch ex As Exception
            ' Any failure to load or create gives Nothing, which the caller must check.
            objInstance = Nothing
        End Try
        Return objInstance

    End Function

    Private Sub mnuToolsGenCode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToolsGenCode.Click
        Dim g As New GenerateCode
        Dim path As String = appPath
        ' Turns the program folder into the engine's folder for the open game, then builds
        ' <GameId>.vb from <GameId>CardPlay.xml there.
        path = path.Replace("CardSharpDesktop", "CardSharpEngine\" & CE.GameId)
        g.CardPlayCode(path & "\" & CE.GameId & "CardPlay.xml", path & "\" & CE.GameId & ".vb")
    End Sub


    Private Sub MainForm_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        If e.KeyChar = "h" Or e.KeyChar = "H" Then
            mnuActHint.PerformClick()
        End If
    End Sub

#Region "Preference handling"

    Private Sub LoadPreferences()
        'on start up read xml file of user prefs
        Dim xml As New XmlDocument
        Try

            If Not IO.File.Exists(appPath & "\Prefs.xml") Then
                ' With no preferences file an empty root is used, so every setting below falls
                ' back to its default.
                xml.LoadXml("<Preferences/>")
            Else
                xml.Load(appPath & "\Prefs.xml")
            End If

            ' name
            myName = XMLFunctions.GetNodeText(xml.DocumentElement, "Name")
            If myName = "" Then
                ' Default name is the Windows user name up to its first space, e.g. "A B" becomes
                ' "A".
                myName = SystemInformation.UserName
                Dim pos As Short = myName.IndexOf(" ")
                If pos > 0 Then
                    myName = myName.Substring(0, pos)
                End If
            End If

            ' settings
            Dim node As XmlElement = CType(xml.DocumentElement.SelectSingleNode("Chars"), XmlElement)
            ' Player images show unless the Chars element says hide, matching SavePreferences,
            ' which writes it only when they are hidden.
            ShowPlayerImages = Not GetBoolAttrib(node, "hide")
            node = CType(xml.DocumentElement.SelectSingleNode("Audio"), XmlElement)
            ' Without an Audio element the field defaults, sound on and speech off, are kept.
            If node IsNot Nothing Then
                EnableSound = GetBoolAttrib(node, "sound")
                EnableSpeech = GetBoolAttrib(node, "speech")
            End If
            node = CType(xml.DocumentElement.SelectSingleNode("Speed"), XmlElement)
            Me.CardPlaySpeed = XMLFunctions.GetNumAttrib(node, "cardplay")
            Me.BidSpeed = XMLFunctions.GetNumAttrib(node, "bid")

            ' background
            node = CType(xml.DocumentElement.SelectSingleNode("Table"), XmlElement)
            Dim imgSrc As String = GetAttrib(node, "src")
            Dim col As String = GetAttrib(node, "backcolor")
            ' A colour is used only when there is no image name and a colour is given; otherwise
            ' the image, GreenFelt.gif by default or when the named one is gone, is loaded.
            If imgSrc.Length = 0 And col.Length Then
                Table.BackColor = XMLFunctions.ConvertToColor(col)
            Else
                ' set table background
                If imgSrc.Length = 0 OrElse Not IO.File.Exists(appPath & "\Images\Table\" & imgSrc) Then imgSrc = "GreenFelt.gif"
                Table.BackgroundImage = Image.FromFile((appPath & "\Images\Table\" & imgSrc).Replace("\", "/"))
            End If
            ' An empty Tag marks a colour background for the options dialog and SavePreferences.
            Table.Tag = imgSrc

            ' cards
            node = CType(xml.DocumentElement.SelectSingleNode("Cards"), XmlElement)
            selectedBack = GetNumAttrib(node, "back")
            ' A back the card images no longer hold falls back to the first.
            If selectedBack < 0 Or selectedBack > bmBack.GetUpperBound(0) Then selectedBack = 0
            ' Needs bmBack from CreateAllCards; the chosen back replaces the default put in slot 0
            ' there.
            bmCards(0) = bmBack(selectedBack)
            ' The small size overrides the image size that CreateAllCards set, before any card
            ' control is made.
            If GetAttrib(node, "size") = "small" Then
                CE.Deck.CardWidth = 72
                CE.Deck.CardHeight = 101
            End If

            ' current game
            Dim gameId As String = XMLFunctions.GetNodeText(xml.DocumentElement, "CurrentGameId")
            If gameId.Length Then
                ' The last game is opened but not started.
                OpenNewCardGame(gameId, False)
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Rewrites the preferences file from the current fields, keeping the Game elements that
    ''' SaveGamePrefs added to it; only the name is escaped for XML.
    ''' </summary>
    Private Sub SavePreferences()
        ' write xml file of user prefs
        Dim xml As New XmlDocument
        Dim xmlString As New Text.StringBuilder("<Preferences>")

        ' name
        xmlString.Append("<Name>" & System.Security.SecurityElement.Escape(myName) & "</Name>")
        xmlString.Append("<CurrentGameId>" & currentGameId & "</CurrentGameId>")

        ' settings
        xmlString.Append("<Audio sound='" & EnableSound.ToString & "' speech='" & EnableSpeech.ToString & "'/>")
        xmlString.Append("<Speed cardplay='" & CardPlaySpeed.ToString & "' bid='" & BidSpeed.ToString & "'/>")
        If Not ShowPlayerImages Then
            xmlString.Append("<Chars hide='true'/>")
        End If

        xmlString.Append("<Table ")

        ' Writes either the image name or the colour, never both, which LoadPreferences reads back
        ' as image or colour.
        If Table.Tag.length Then
            xmlString.Append("src='" & Table.Tag & "'/>")
        Else
            xmlString.Append("backcolor='" & XMLFunctions.ColorToString(Table.BackColor) & "'/>")
        End If

        ' cards
        xmlString.Append("<Cards back='" & selectedBack.ToString & "'")
        If CE.Deck.CardWidth < 100 Then
            xmlString.Append(" size='small'")
        End If
        xmlString.Append("/>")

        xmlString.Append("</Preferences>")
        ' Write errors are ignored, leaving the old file in place.
        Try
            xml.LoadXml(xmlString.ToString)
            If IO.File.Exists(appPath & "\Prefs.xml") Then
                Dim oldPrefs As New XmlDocument
                oldPrefs.Load(appPath & "\Prefs.xml")
                For Each game As XmlNode In oldPrefs.DocumentElement.SelectNodes("Game")
                    xml.DocumentElement.AppendChild(xml.ImportNode(game, True))
                Next
            End If
            xml.Save(appPath & "\Prefs.xml")
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Needs Prefs.xml to exist, since Load throws otherwise; it adds to the file rather than
    ''' rewriting it.
    ''' </summary>
    Private Sub SaveGamePrefs()
        Dim node As XmlElement
        Dim xml As New XmlDocument
        xml.Load(appPath & "\Prefs.xml")

        ' get game prefs
        Dim game As XmlElement = CType(xml.DocumentElement.SelectSingleNode("Game[@id='" & currentGameId & "']"), XmlElement)

        ' create game prefs if required
        If game Is Nothing Then
            game = xml.CreateElement("Game")
            game.SetAttribute("id", currentGameId)
            xml.DocumentElement.AppendChild(game)
            Dim ix As Short
            ' A new Game element gets one Player element for each computer seat, 2 and up.
            For ix = 2 To CE.NumberPlayers
                node = xml.CreateElement("Player")
                node.SetAttribute("number", ix.ToString)
                game.AppendChild(node)
            Next
        End If

        ' create player nodes
        Dim pnum As Short
        ' Every Player element then gets the seat's current name and avatar.
        For Each node In game.SelectNodes("Player")
            pnum = XMLFunctions.GetNumAttrib(node, "number")
            node.SetAttribute("name", CE.Player(pnum).Id)
            node.SetAttribute("avatar", CE.Player(pnum).Avatar)
        Next

        xml.Save(appPath & "\Prefs.xml")
    End Sub

#End Region

    '################################################################
    Private Sub CreateAllCards()  ' load all cards
        ' Builds the face and back bitmaps from the standard deck definition; each is copied into
        ' a new Bitmap owned by this form.
        Dim c As New MakeCardDeck

        c.CreateCards(appPath & "\Images\Cards\StandardDeck.xml")
        Dim ix As Short
        For ix = 1 To 52
            bmCards(ix) = New Bitmap(c.bmCards(ix))
        Next
        ReDim bmBack(c.numBacks - 1)
        For ix = 0 To c.numBacks - 1
            bmBack(ix) = New Bitmap(c.bmBack(ix))
        Next
        ' selectedBack is still 0 here; LoadPreferences sets the saved back afterwards.
        bmCards(0) = bmBack(selectedBack)
        ' Card size follows the images unless the preferences choose the small size.
        CE.Deck.CardWidth = c.Width
        CE.Deck.CardHeight = c.Height

    End Sub

    '########## LICENCING ##########
    Private Sub LicCheck()

        lic = New Licencing
        ' PROD_NAME names the entry under which the key and the trial start date are stored.
        licKey = lic.GetLicenceKey(PROD_NAME)

        If licKey = "error" Then
            MsgBox("Invalid Licence Key" & vbCrLf & "Please contact support@vendor.example if you are a licensed user", MsgBoxStyle.Exclamation)
            Application.Exit()
        End If

        ' A stored key unlocks new games and removes the register and buy menus.
        If licKey.Length Then
            tbNewGame.Enabled = True
            mnuFileOpen.Enabled = True
            mnuRegister.Enabled = False
            mnuBuyNow.Visible = False
        Else
            Dim loadDt As Date = lic.GetLoadDate(PROD_NAME, "cs")
            ' Year 1 is the default date, meaning no start date was stored, so the first run
            ' records today.
            If loadDt.Year = 1 Then
                loadDt = Now
                lic.WriteLoadDate(PROD_NAME, "cs", loadDt)
            End If
            Dim url As String = appPath & "\LicenceOpts.htm"
            ' The trial lasts 14 days: a start 14 days ago still plays, 15 days ago shows the
            ' expired page and new games stay disabled from the designer.
            If DateDiff(DateInterval.Day, loadDt, Now) > 14 Then
                ' display expired message
                url &= "?expired"
            Else
                tbNewGame.Enabled = True
                mnuFileOpen.Enabled = True
            End If
            ' Unlicensed users always see the licence options page in a separate browser window.
            webForm = New frmBrowser
            webForm.Show(Me)
            webForm.Browser.Navigate(url)
        End If
    End Sub

    ''' <summary>
    ''' Stores the new key, drops the trial date and unlocks the game; updating licKey lets the
    ''' About box show it at once.
    ''' </summary>
    Private Sub webForm_RegistrationComplete(ByVal code As String) Handles webForm.RegistrationComplete
        ' should be done automatically in the licensing stuff
        lic.WriteLicenceKey(PROD_NAME, code)
        lic.DeleteLoadDate(PROD_NAME, "cs")
        tbNewGame.Enabled = True
        mnuFileOpen.Enabled = True
        mnuRegister.Enabled = False
        mnuBuyNow.Visible = False
        licKey = code
    End Sub

#Region " SHELL COMMANDS "

    Private Sub LaunchURL(ByVal url As String)

        Try
            ' Passing a URL to Process.Start opens it in the default browser.
            Process.Start(url)
        Catch ex As Exception
            MsgBox("Unable to load your browser")
        End Try

    End Sub

    Private Function ApplicationPath() As String
        Dim result As String = Application.StartupPath
        ' Cuts from the first \bin on, e.g. C:\Work\CardSharpDesktop\bin\Debug becomes
        ' C:\Work\CardSharpDesktop, so images and games are found in the project folder; a path
        ' without \bin is kept as it is.
        Dim pos As Short = result.IndexOf("\bin")
        If pos > 0 Then
            result = result.Substring(0, pos)
        End If
        Return result
    End Function

#End Region

End Class
