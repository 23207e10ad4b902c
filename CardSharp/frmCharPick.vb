Public Class frmCharPick

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Holds every file in the Chars folder, though only .xml files become list entries.
    ''' </summary>
    Private charFiles() As String
    Private appPath As String
    ''' <summary>
    ''' The single preview drawn in picChar, unloaded before a replacement is made.
    ''' </summary>
    Private character As Character

    ''' <summary>
    ''' Set True only by Accept, so after closing the caller can tell accept from cancel.
    ''' </summary>
    Public Accept As Boolean
    Public NumPlayers As Short

    ''' <summary>
    ''' Indexed by player number 2 to NumPlayers, with list row i holding slot i + 2, so NumPlayers
    ''' must not exceed 4.
    ''' </summary>
    Public PlayerName(4) As String
    Public CharName(4) As String

    Private Sub frmCharPick_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        appPath = Application.StartupPath
        ' Drops a trailing "\bin", e.g. "C:\Game\bin" becomes "C:\Game", before the Chars folder
        ' is located.
        If appPath.EndsWith("\bin") = True Then appPath = appPath.Substring(0, appPath.Length - 4)

        Dim playerNum As Short
        ' Row 0 is player 2, so NumPlayers 4 gives rows for players 2, 3 and 4.
        For playerNum = 2 To NumPlayers
            lvPlayers.Items.Add(PlayerName(playerNum))
        Next

        charFiles = System.IO.Directory.GetFiles(appPath & "\Chars")
        Dim f As String
        For Each f In charFiles
            If System.IO.Path.GetExtension(f) = ".xml" Then lbChars.Items.Add(System.IO.Path.GetFileNameWithoutExtension(f))
        Next

        ' Needs at least one row; with NumPlayers below 2, Items(0) throws.
        lvPlayers.Items(0).Selected = True

    End Sub

    Private Sub lbChars_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbChars.SelectedValueChanged

        ' A character pick is ignored while no player is selected.
        If lvPlayers.SelectedItems.Count = 0 Then Exit Sub

        If Not character Is Nothing Then
            character.Unload()
            character = Nothing
        End If

        picChar.Image = Nothing

        character = New Character(picChar)
        Dim DefName As String = appPath & "\Chars\" & lbChars.SelectedItem & ".xml"
        ' On a failed load, the player's previous choice is kept.
        If character.Load(DefName) = False Then Exit Sub
        character.EnableAnimation = False
        character.Visible = True
        CharName(lvPlayers.SelectedIndices(0) + 2) = System.IO.Path.GetFileNameWithoutExtension(DefName)

    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Accept = True
        Me.Close()
    End Sub

    Private Sub btnCan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCan.Click
        Me.Close()
    End Sub

    Private Sub lvPlayers_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvPlayers.SelectedIndexChanged
        If lvPlayers.SelectedItems.Count > 0 Then
            ' Changing the selection fires lbChars_SelectedValueChanged, which reloads the
            ' preview.
            lbChars.SelectedItem = CharName(lvPlayers.SelectedIndices(0) + 2)
        End If
    End Sub

    Private Sub lvPlayers_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.LabelEditEventArgs) Handles lvPlayers.AfterLabelEdit
        ' Nothing means the edit was cancelled, so the old name stays.
        If e.Label Is Nothing Then Exit Sub
        PlayerName(lvPlayers.SelectedIndices(0) + 2) = e.Label
    End Sub
End Class
