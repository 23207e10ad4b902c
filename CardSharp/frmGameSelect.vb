''' <summary>
''' Start dialog that lists each subfolder of Games as a game and shows its description. After it
''' closes, callers read accept and SelectedGame.
''' </summary>
Public Class frmGameSelect

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Stays False unless Play is used, so Cancel or closing the window reports no choice.
    ''' </summary>
    Public accept As Boolean

    Public SelectedGame As String

    Private GL As ClassLibrary.GenLib

    Private XMLLib As ClassLibrary.XMLFunctions

    ''' <summary>
    ''' Same order as the lstGames items, so a list index gives the game's full folder path.
    ''' </summary>
    Private gameDirs() As String

    Private Sub frmGameSelect_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        PopulateGameList()
        ' Selecting index 0 fires SelectedIndexChanged, which shows the first description. This
        ' needs at least one game folder.
        lstGames.SelectedIndex = 0
        ' Centres on the primary screen: with a width of 1920 and a form 400 wide, Left is 760.
        Me.Left = Int((Screen.PrimaryScreen.Bounds.Width - Me.Width) / 2)
        Me.Top = Int((Screen.PrimaryScreen.Bounds.Height - Me.Height) / 2)
    End Sub

    Private Sub btnPlay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPlay.Click
        SelectedGame = CStr(lstGames.SelectedItem)
        accept = True
        Me.Close()
    End Sub

    Private Sub btnCan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCan.Click
        Me.Close()
    End Sub

    Private Sub PopulateGameList()
        Dim gamePath As String
        lstGames.Items.Clear()
        gameDirs = IO.Directory.GetDirectories(ClassLibrary.GenLib.AppPath() & "\Games")
        For Each gamePath In gameDirs
            lstGames.Items.Add(IO.Path.GetFileName(gamePath))
        Next gamePath
    End Sub

    Private Sub lstGames_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstGames.SelectedIndexChanged
        Dim gameFile As String
        Dim gameDoc As New Xml.XmlDocument()
        Dim desc As String

        ' With no resolver, external references in the game file are not fetched.
        gameDoc.XmlResolver = Nothing
        gameFile = gameDirs(lstGames.SelectedIndex)
        Try
            ' The description file is named after its folder, as in Games\X\X.xml.
            gameDoc.Load(gameFile & "\" & IO.Path.GetFileName(gameFile) & ".xml")
            desc = ClassLibrary.XMLFunctions.GetNodeText(gameDoc.DocumentElement, "GAME/DESCRIPTION")
            ' Tabs are stripped so indentation from the XML source does not show in the label.
            labDescrip.Text = desc.Replace(vbTab, "")
        Catch ex As Exception
            ' Any failure, such as a missing file, bad XML or a missing node, leaves the
            ' description blank.
            labDescrip.Text = ""
        End Try
    End Sub

    Private Sub lstGames_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstGames.DoubleClick
        btnPlay_Click(Nothing, Nothing)
    End Sub
End Class
