' Helpers that drive the program as a user does: MainForm started as modMain starts it, its menus
' clicked and its handlers called through reflection, since they are not public.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Module Program

    Public ReadOnly AppFolder As String = Application.StartupPath

    ''' <summary>
    ''' Writes Prefs.xml (removes it when prefs is empty, keeps it when Nothing), then starts MainForm
    ''' as modMain does.
    ''' </summary>
    Function StartMainForm(Optional ByVal prefs As String = "") As MainForm
        Dim prefsFile As String = IO.Path.Combine(AppFolder, "Prefs.xml")
        If prefs Is Nothing Then
        ElseIf prefs = "" Then
            IO.File.Delete(prefsFile)
        Else
            IO.File.WriteAllText(prefsFile, "<Preferences>" & prefs & "</Preferences>")
        End If
        Dim frm As New MainForm
        frm.Show()
        Application.DoEvents()
        Return frm
    End Function

    Function Member(ByVal obj As Object, ByVal name As String) As Object
        Dim flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic
        Dim prop As PropertyInfo = obj.GetType.GetProperty(name, flags)
        If prop IsNot Nothing Then Return prop.GetValue(obj, Nothing)
        Return obj.GetType.GetField(name, flags).GetValue(obj)
    End Function

    Sub SetMember(ByVal obj As Object, ByVal name As String, ByVal value As Object)
        obj.GetType.GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(obj, value)
    End Sub

    Function CallPrivate(ByVal obj As Object, ByVal name As String, ByVal ParamArray args() As Object) As Object
        Return obj.GetType.GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(obj, args)
    End Function

    Function Engine(ByVal frm As MainForm) As CardEngine
        Return CType(Member(frm, "CE"), CardEngine)
    End Function

    Sub ClickMenu(ByVal frm As MainForm, ByVal name As String)
        CType(Member(frm, name), MenuItem).PerformClick()
        Application.DoEvents()
    End Sub

    Sub ClickTable(ByVal frm As MainForm)
        CallPrivate(frm, "Table_Click", frm, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Runs action, answering each message box that opens meanwhile with the button reply (or
    ''' closing it) and handing any other dialog to answer; gives the texts of the message boxes.
    ''' </summary>
    Function AnswerDialogs(ByVal action As Action, Optional ByVal answer As Action(Of Form) = Nothing, Optional ByVal reply As String = "") As List(Of String)
        Dim texts As New List(Of String)
        Dim t As New Timer
        t.Interval = 50
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms
                                   If Not f.Modal Then Continue For
                                   If f.GetType.Name.Contains("MessageBox") Then
                                       texts.Add(CStr(Member(f, "msgbox_text")))
                                       For Each b As Button In CType(Member(f, "buttons"), Button())
                                           If b IsNot Nothing AndAlso b.Text.Replace("&", "") = reply Then b.PerformClick()
                                       Next
                                       f.Close()
                                   Else
                                       answer(f)
                                   End If
                                   Exit For
                               Next
                           End Sub
        ' A closed MainForm calls Application.Exit, whose quit message would end the next modal
        ' loop at once; DoEvents takes it first.
        Application.DoEvents()
        t.Start()
        Try
            action()
        Finally
            t.Stop()
        End Try
        Return texts
    End Function

    Sub ClickToolbar(ByVal frm As MainForm, ByVal button As String)
        CallPrivate(frm, "ToolBar_ButtonClick", frm, New ToolBarButtonClickEventArgs(CType(Member(frm, button), ToolBarButton)))
    End Sub

    ''' <summary>
    ''' Opens the game named in Prefs.xml, starts a new game, and bids the hint for the human, so
    ''' the table waits for his first card; he clicks even a single legal card.
    ''' </summary>
    Function StartTable(ByVal game As String, Optional ByVal prefs As String = "") As MainForm
        Dim frm As MainForm = StartMainForm("<CurrentGameId>" & game & "</CurrentGameId><Speed cardplay='10' bid='10'/>" & prefs)
        Dim ce As CardEngine = Engine(frm)
        SetMember(ce, "AutoPlayOne", False)
        ClickMenu(frm, "mnuActNewGame")
        PlayUntil(frm, Function() ce.WaitingFor <> CardEngine.WaitFor.Bid)
        Return frm
    End Function
End Module

Module Play

    ''' <summary>
    ''' Clicks the link of ShowBox whose target is href, as a user clicks it.
    ''' </summary>
    Sub ClickLink(ByVal frm As MainForm, ByVal href As String)
        For Each line As LinkLabel In CType(Member(frm, "ShowBox"), Control).Controls
            For Each link As LinkLabel.Link In line.Links
                If CStr(link.LinkData) = href Then
                    CallPrivate(line, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(link))
                    Exit Sub
                End If
            Next
        Next
        Throw New InvalidOperationException("No link " & href & " in " & PageText(frm))
    End Sub

    Function LinkTargets(ByVal frm As MainForm) As List(Of String)
        Dim targets As New List(Of String)
        For Each line As LinkLabel In CType(Member(frm, "ShowBox"), Control).Controls
            For Each link As LinkLabel.Link In line.Links
                targets.Add(CStr(link.LinkData))
            Next
        Next
        Return targets
    End Function

    ''' <summary>
    ''' The text that ShowBox, or another browser, shows, a line each.
    ''' </summary>
    Function PageText(ByVal frm As MainForm, Optional ByVal browser As String = "ShowBox") As String
        Dim text As String = ""
        For Each line As LinkLabel In CType(Member(frm, browser), Control).Controls
            text &= line.Text & vbLf
        Next
        Return text
    End Function

    Function Status(ByVal frm As MainForm) As String
        Return CType(Member(frm, "StatusBar"), StatusBar).Panels(0).Text
    End Function

    ''' <summary>
    ''' Clicks the first card of the human's hand that the table lets him click.
    ''' </summary>
    Sub ClickLegalCard(ByVal frm As MainForm)
        If CBool(Member(frm, "pModalDisplay")) Then ClickTable(frm)
        For Each card As PlayingCard In Engine(frm).Player(1).CardsInHand
            Dim pb As PictureBox = CType(card.UIObj, PictureBox)
            If pb.Enabled Then
                CallPrivate(frm, "Card_Click", pb, EventArgs.Empty)
                Exit Sub
            End If
        Next
        Throw New InvalidOperationException("No card can be clicked")
    End Sub

    ''' <summary>
    ''' Plays as the human until done: bids the hint, plays the first legal card, or clicks the
    ''' table.
    ''' </summary>
    Sub PlayUntil(ByVal frm As MainForm, ByVal done As Func(Of Boolean))
        Dim ce As CardEngine = Engine(frm)
        Do Until done()
            Select Case ce.WaitingFor
                Case CardEngine.WaitFor.Bid : ClickLink(frm, ce.SpecificGame.GetBid(True))
                Case CardEngine.WaitFor.Card : ClickLegalCard(frm)
                Case Else : ClickTable(frm)
            End Select
        Loop
    End Sub

    ''' <summary>
    ''' Plays as the human until the game ends: bids with bid, plays the first legal card and clicks
    ''' the table when asked; endOfHand runs at each end-of-hand message.
    ''' </summary>
    Sub PlayGame(ByVal frm As MainForm, ByVal bid As Func(Of List(Of String), String), ByVal endOfHand As Action)
        Dim ce As CardEngine = Engine(frm)
        For steps As Integer = 1 To 5000
            If Not CBool(Member(frm, "gameInProgress")) Then Exit Sub
            Select Case ce.WaitingFor
                Case CardEngine.WaitFor.Bid
                    ClickLink(frm, bid(LinkTargets(frm)))
                Case CardEngine.WaitFor.Card
                    ClickLegalCard(frm)
                Case CardEngine.WaitFor.Click, CardEngine.WaitFor.Keypress
                    If Status(frm) = "Click the table to go on" Then endOfHand()
                    ClickTable(frm)
                Case Else
                    Throw New InvalidOperationException("Play stopped: " & Status(frm))
            End Select
        Next
        Throw New InvalidOperationException("Game did not end")
    End Sub
End Module

''' <summary>
''' MainForm with a game open but not started, shared by the rule tests of that game.
''' </summary>
Public Class GameTable
    Implements IDisposable

    Public Form As MainForm
    Public CE As CardEngine

    Public Sub New(ByVal game As String)
        Form = StartMainForm("<CurrentGameId>" & game & "</CurrentGameId><Speed cardplay='10' bid='10'/>")
        CE = Engine(Form)
    End Sub

    ''' <summary>
    ''' Gives the seat these cards, sorted as dealt.
    ''' </summary>
    Public Function Deal(ByVal seat As Short, ByVal names As String) As CardCollection
        Dim hand As CardCollection = CE.Player(seat).CardsInHand
        hand.Clear()
        For Each name As String In names.Split(","c)
            hand.Add(CE.Deck.GetCard(name))
            hand.Last.Status = CardStatus.Undefined
        Next
        CE.SortCards(hand)
        Return hand
    End Function

    Public Shared Function Names(ByVal cards As CardCollection) As String
        Dim list As New List(Of String)
        For Each card As PlayingCard In cards
            list.Add(card.Name)
        Next
        Return String.Join(",", list)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Form.Close()
    End Sub
End Class

Public Class SpadesTable
    Inherits GameTable

    Public Sub New()
        MyBase.New("Spades")
    End Sub
End Class

Public Class KlaberjassTable
    Inherits GameTable

    Public Sub New()
        MyBase.New("Klaberjass")
    End Sub
End Class
