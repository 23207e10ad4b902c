Imports System.Drawing
Imports System.Xml
Imports System.Windows.Forms
Imports System.Threading
Imports CardSharpEngine

''' <summary>
''' Turns CardEngine requests into changes on MainForm controls. Each card's UIObj holds its
''' PictureBox, and each player's UIObj holds a Character, with Label objects in UICaption and
''' UISpeechBox.
''' </summary>
Public Class UIProxy
    Implements IUserInterfaceProxy
    Private Const COMMA As Char = ","c

    Public UIActions As String
    Public Form As MainForm
    ''' <summary>
    ''' Must be set through CardEngine before any player-based method runs; HideInfo, ShowPlayer and
    ''' Speak all read it.
    ''' </summary>
    Private CE As CardEngine

    ''' <summary>
    ''' Both events are raised only by EnableGame.
    ''' </summary>
    Event GameStarted()
    Event GameEnded()

    WriteOnly Property CardEngine() As CardEngine
        Set(ByVal value As CardEngine)
            CE = value
        End Set
    End Property

    Public Sub Analysis(ByVal player As String, ByVal obj As String, ByVal comment As String) Implements IUserInterfaceProxy.Analysis
        ' Output is appended to the browser body through late binding, and is dropped while the
        ' pane is hidden. An empty player name writes only the comment.
        If Form.BrowserAnal.Visible Then
            Dim body As Object = Form.BrowserAnal.Document.body
            With body
                If player.Length <> 0 Then
                    .innerHtml &= player & ": " & ControlChars.Tab & obj & ControlChars.Tab & comment & "<br>"
                Else
                    .innerHtml &= comment & "<br>"
                End If
                .doScroll()
            End With
        End If
    End Sub

    ''' <summary>
    ''' Builds centred HTML with one link per option, whose target and text are the option itself.
    ''' Splitting is on commas only, so "Yes, No" gives "Yes" and " No" with its space kept. It also
    ''' sets InModalDisplay.
    ''' </summary>
    Sub AskQuestion(ByVal mess As String, ByVal opts As String) Implements IUserInterfaceProxy.AskQuestion
        ' split opts into 1 or more links
        ' format of opts is comma separated string "opt1, opt2, ..."
        Dim options() As String
        Dim elcode As String = "<center><h4>" & mess & "</h4><b>"
        options = opts.Split(COMMA)
        For i As Short = 0 To options.GetUpperBound(0)
            elcode += "<br><a href='" & options(i) & "'>" & options(i) & "</a>"
        Next
        elcode += "</b></center>"
        Form.InModalDisplay = True
        Form.ShowBrowserText(elcode, "CENTER")
        Form.StatusBar.Panels(0).Text = "Select an answer"
    End Sub
    ''' <summary>
    ''' The hand cursor marks an enabled card as clickable.
    ''' </summary>
    Public Sub EnableCard(ByVal card As PlayingCard, ByVal flag As Boolean) Implements IUserInterfaceProxy.EnableCard
        Dim pb As PictureBox = CType(card.UIObj, PictureBox)
        pb.Enabled = flag
        If flag Then
            pb.Cursor = Cursors.Hand
        Else
            pb.Cursor = Cursors.Default
        End If
    End Sub
    Sub EnableHand(ByVal flag As Boolean) Implements IUserInterfaceProxy.EnableHand

    End Sub
    Public Sub EnableGame(ByVal flag As Boolean) Implements IUserInterfaceProxy.EnableGame
        If flag Then
            RaiseEvent GameStarted()
        Else
            RaiseEvent GameEnded()
        End If
    End Sub
    ''' <summary>
    ''' With no card, every card of the deck that has a picture box is hidden.
    ''' </summary>
    Sub HideCard(Optional ByVal card As PlayingCard = Nothing) Implements IUserInterfaceProxy.HideCard
        If card Is Nothing Then
            For cardNo As Short = 1 To 52
                card = CE.Deck.GetCard(cardNo)
                If card IsNot Nothing AndAlso card.UIObj IsNot Nothing Then CType(card.UIObj, PictureBox).Visible = False
            Next
            Exit Sub
        End If
        Dim pb As PictureBox = CType(card.UIObj, PictureBox)
        pb.Visible = False
    End Sub

    ''' <summary>
    ''' Player numbers run from 1 to NumberPlayers.
    ''' </summary>
    Sub HideInfo() Implements IUserInterfaceProxy.HideInfo
        Form.ShowBox.Visible = False
        ' hide any speech balloons outstanding
        Dim i As Short, lbl As Label
        For i = 1 To CE.NumberPlayers
            lbl = CType(CE.Player(i).UISpeechBox, Label)
            If lbl IsNot Nothing Then
                lbl.Visible = False
            End If
        Next
    End Sub
    ''' <summary>
    ''' Highlighting shows white on red and plays EyesDown. Clearing it restores the Cornsilk and
    ''' black that ShowPlayer sets.
    ''' </summary>
    Sub HilightPlayer(ByVal playNo As Short, ByRef flag As Boolean) Implements IUserInterfaceProxy.HilightPlayer
        Dim lbl As Label = CType(CE.Player(playNo).UICaption, Label)
        If flag Then
            lbl.BackColor = Color.Red
            lbl.ForeColor = Color.White
            DoAnimation(playNo, "EyesDown")
        Else
            lbl.BackColor = Color.Cornsilk
            lbl.ForeColor = Color.Black
        End If
    End Sub

    ''' <summary>
    ''' Slides the card in 5 steps when CardPlaySpeed is 0 or less, otherwise in 3, with about 10 ms
    ''' per step. Int rounds down, so 110 px over 3 steps moves 36 each to 108, and the final line
    ''' snaps the card to 110. A pause waits 300 - speed * 30 ms, so a speed of 5 waits 150 ms.
    ''' </summary>
    Sub MoveCardTo(ByVal card As PlayingCard, ByVal xPos As Short, ByVal yPos As Short, Optional ByVal toCard As PlayingCard = Nothing, Optional ByVal pause As Boolean = False) Implements IUserInterfaceProxy.MoveCardTo
        Dim img As PictureBox = CType(card.UIObj, PictureBox)
        Dim steps As Short
        If toCard IsNot Nothing Then
            ' A target card overrides xPos and yPos with its own picture box position.
            xPos = CShort(toCard.UIObj.Left)
            yPos = CShort(toCard.UIObj.Top)
        End If
        If Form.CardPlaySpeed <= 0 Then
            steps = 5
        Else
            steps = 3
        End If
        Dim i As Short
        Dim xInc As Short = CShort( _
            Int((xPos - img.Left) / steps))
        Dim yInc As Short = CShort( _
            Int((yPos - img.Top) / steps))
        For i = 1 To steps
            With img
                .Location = New Point(.Left + xInc, .Top + yInc)
            End With
            Wait(10)
        Next
        img.Location = New Point(xPos, yPos)
        If pause Then Wait(CShort(300 - (Form.CardPlaySpeed * 30)))
    End Sub

    Public Sub NudgeCard(ByVal card As PlayingCard, ByVal axis As String, ByVal amt As Short) Implements IUserInterfaceProxy.NudgeCard
        ' from hand point of view, this physically moves the card to a set distance in a set direction

        ' set the .left or .top (depending on axis) of the image by amt
        Dim img As PictureBox = CType(card.UIObj, PictureBox)
        ' Only "y" moves the card vertically; any other axis moves it horizontally.
        If axis = "y" Then
            img.Top += amt
        Else
            img.Left += amt
        End If
    End Sub
    ''' <summary>
    ''' Nothing plays while EnableSound is off. A source containing "$" is a file path with tokens,
    ''' so "$gamepath\x.wav" becomes appPath\Games\&lt;currentGameId&gt;\x.wav. Any other source is
    ''' an embedded resource name.
    ''' </summary>
    Public Sub Play(ByVal src As String) Implements IUserInterfaceProxy.Play
        Dim defn As String
        If Form.EnableSound Then
            If src.IndexOf("$") >= 0 Then
                ' play wav file
                defn = src.Replace("$gamepath", Form.appPath & "\Games\" & Form.currentGameId)
                defn = defn.Replace("$path", Form.appPath)
                PlaySound.PlayWavFile(defn)
            Else
                ' play the embedded resource
                defn = src
                PlaySound.PlayWavResource(defn)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creates the card's picture box on first use and stores it in card.UIObj for later calls.
    ''' Side "face" paints card.Number and "back" paints 0; any other value leaves the image
    ''' unchanged.
    ''' </summary>
    Public Sub PositionCard(ByVal card As PlayingCard, ByVal xPos As Short, ByVal yPos As Short, ByVal side As String, ByVal enabled As Boolean) Implements IUserInterfaceProxy.PositionCard
        Dim pb As PictureBox = CType(card.UIObj, PictureBox)
        If pb Is Nothing Then
            pb = Form.CreateCard(card.Number)
            card.UIObj = pb
        End If
        With pb
            .Left = xPos
            .Top = yPos
            .Enabled = enabled
            If side = "face" Then
                Form.PaintCard(pb, card.Number)
            ElseIf side = "back" Then
                Form.PaintCard(pb, 0)
            End If
        End With
    End Sub

    Sub ShowCardBack(ByVal card As PlayingCard) Implements IUserInterfaceProxy.ShowCardBack
        If card Is Nothing Then Exit Sub
        Form.PaintCard(CType(card.UIObj, PictureBox), 0)
    End Sub

    Sub ShowCardFace(ByVal card As PlayingCard) Implements IUserInterfaceProxy.ShowCardFace
        If card Is Nothing Then Exit Sub
        Form.PaintCard(CType(card.UIObj, PictureBox), card.Number)
    End Sub

    Sub ShowMessageBox(ByVal mess As String) Implements IUserInterfaceProxy.ShowMessageBox
        ' Put passed text in a message box
        MsgBox(mess, MsgBoxStyle.Information, Nothing)
    End Sub

    ''' <summary>
    ''' On the first call the picture box and Character are created, loading
    ''' Chars\&lt;Avatar&gt;.xml, and later calls only move them. The caption sits under the
    ''' picture, overlapping it by 1 px. The speech box is 90 by 24 and starts hidden; Speak
    ''' positions it.
    ''' </summary>
    Public Sub ShowPlayer(ByVal playNo As Short, ByVal xPos As Short, ByVal yPos As Short) Implements IUserInterfaceProxy.ShowPlayer
        If playNo = 1 Then
            ' this is a kluge ! to ensure player 1 has right name displayed
            CE.Player(playNo).Id = Form.myName
        End If
        Dim avatar As String = CE.Player(playNo).Avatar
        Dim lbl As Label
        Dim pic As PictureBox
        If CE.Player(playNo).UIObj Is Nothing Then
            pic = Form.CreatePlayerImg()
            Dim ch As New Character(pic)
            ch.Load(Form.appPath & "\Chars\" & avatar & ".xml")
            CE.Player(playNo).UIObj = ch
            ch.Visible = Form.ShowPlayerImages
        Else
            pic = CType(CE.Player(playNo).UIObj.Picture, PictureBox)
        End If
        pic.Left = xPos
        pic.Top = yPos
        If CE.Player(playNo).UICaption Is Nothing Then
            lbl = Form.CreateLabel()
            lbl.Width = pic.Width
            lbl.Height = 24
            lbl.BorderStyle = BorderStyle.Fixed3D
            CE.Player(playNo).UICaption = lbl
        Else
            lbl = CType(CE.Player(playNo).UICaption, Label)
        End If
        lbl.Left = xPos
        lbl.Top = pic.Top + pic.Height - 1
        lbl.BackColor = Color.Cornsilk
        lbl.ForeColor = Color.Black
        lbl.Text = CE.Player(playNo).Id
        ' now the speech box (note this is created invisibly)
        If CE.Player(playNo).UISpeechBox Is Nothing Then
            lbl = Form.CreateLabel()
            lbl.Size = New Size(90, 24)
            lbl.BackColor = SystemColors.Info
            lbl.BorderStyle = BorderStyle.FixedSingle
            lbl.Visible = False
            CE.Player(playNo).UISpeechBox = lbl
        End If
    End Sub

    ''' <summary>
    ''' data must hold at least two comma-separated parts: "12,85" shows 12 for this hand and 85 for
    ''' the total.
    ''' </summary>
    Sub ShowScore(ByVal PlayNo As Short, ByVal data As String) Implements IUserInterfaceProxy.ShowScore
        Dim scores As String() = data.Split(COMMA)
        Form.scoreThisHand(PlayNo).Text = scores(0)
        Form.scoreTotal(PlayNo).Text = scores(1)
    End Sub
    Sub ShowText(ByVal txt As String, ByVal modal As Boolean, ByVal pos As String) Implements IUserInterfaceProxy.ShowText
        Form.ShowBrowserText(txt, pos)
        ' This only sets InModalDisplay; nothing here clears it.
        If modal Then Form.InModalDisplay = True
    End Sub

    Sub ShowPlayerInfo(ByVal PlayNo As Short, ByVal txt As String) Implements IUserInterfaceProxy.ShowPlayerInfo
        Dim labl As Label = CType(CE.Player(PlayNo).UICaption, Label)
        ' With an Id of West and txt "dealer" the caption reads "West (dealer)"; an empty txt
        ' shows the Id alone.
        If txt.Length <> 0 Then txt = " (" & txt & ")"
        labl.Text = CE.Player(PlayNo).Id & txt
    End Sub

    ''' <summary>
    ''' The balloon appears 30 px right and 20 px below the player picture even when speech is off.
    ''' The call blocks for 2000 - BidSpeed * 200 ms, so 1000 ms at a BidSpeed of 5. With hide False
    ''' the balloon stays until HideInfo.
    ''' </summary>
    Public Sub Speak(ByVal playNo As Short, ByVal mess As String, Optional ByVal hide As Boolean = True) Implements IUserInterfaceProxy.Speak
        ' speak the text mess. Display it in the speech box too
        Dim lbl As Label = CType(CE.Player(playNo).UISpeechBox, Label)
        If lbl Is Nothing Then Exit Sub
        With lbl
            .Left = CE.Player(playNo).PicPosX + 30
            .Top = CE.Player(playNo).PicPosY + 20
            .Text = mess
            .BringToFront()
            .Visible = True
        End With ' lbl
        If Form.EnableSpeech Then
            CE.Player(playNo).UIObj.Play("Speak")
            CE.Player(playNo).UIObj.Speak(mess)
        End If
        Wait(CShort(2000 - (Form.BidSpeed * 200)))
        If hide Then
            lbl.Visible = False
        End If
    End Sub

    Sub DoAnimation(ByVal playNo As Short, ByVal anim As String) Implements IUserInterfaceProxy.DoAnimation
        ' play elastic animation as file on player playNo (if poss)
        CE.Player(playNo).UIObj.Play(anim)
    End Sub
    ''' <summary>
    ''' Panel numbers start at 1, so the default 1 writes Panels(0).
    ''' </summary>
    Sub UpdateStatusLine(ByVal mess As String, Optional ByVal panel As Short = 1) Implements IUserInterfaceProxy.UpdateStatusLine
        ' update status bar
        Form.StatusBar.Panels(panel - 1).Text = mess
    End Sub
    ''' <summary>
    ''' DoEvents first lets pending repaints, such as a moved card, appear before the thread sleeps.
    ''' The UI does not respond during the sleep, and queued input handlers may run inside DoEvents.
    ''' </summary>
    Sub Wait(ByVal milliseconds As Short) Implements IUserInterfaceProxy.Wait
        ' update screen and wait ms
        Application.DoEvents()
        System.Threading.Thread.Sleep(milliseconds)
    End Sub
    Public Sub HilightCard(ByVal card As PlayingCard, ByVal colstr As String) Implements IUserInterfaceProxy.HilightCard
        ' add coloured rectangle border to the card
        Dim pb As PictureBox = CType(card.UIObj, PictureBox)
        ' The highlight stays for 2 s, then Invalidate makes the box repaint.
        Form.HighlightCard(pb, Color.FromName(colstr))
        Wait(2000)
        pb.Invalidate()
    End Sub

    ''' <summary>
    ''' Shows the choices not marked enabled="False" as links, as AskQuestion builds them; the
    ''' clicked value reaches CardEngine.ResumePlay as the bid.
    ''' </summary>
    Public Sub ShowBidOptions(ByVal node As System.Xml.XmlElement) Implements IUserInterfaceProxy.ShowBidOptions
        Dim opts As New List(Of String)
        For Each choice As XmlElement In node.ChildNodes
            If choice.GetAttribute("enabled") <> "False" Then opts.Add(choice.GetAttribute("value"))
        Next
        AskQuestion(node.GetAttribute("mess"), String.Join(COMMA, opts))
    End Sub
End Class
