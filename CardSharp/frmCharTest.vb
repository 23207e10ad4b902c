''' <summary>
''' Developer test form for two uses: loading a character definition into picChar and playing its
''' animations, and building card images from the standard deck file and showing one by index.
''' </summary>
Public Class frmCharTest

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private charFiles() As String

    ''' <summary>
    ''' Root folder for the Chars and Images folders, taken from the startup path with a trailing
    ''' "\bin" removed, so "...\App\bin" becomes "...\App".
    ''' </summary>
    Private appPath As String

    Dim character As Character

    Dim cardMaker As MakeCardDeck

    Private Sub frmCharTest_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim s As String
        appPath = Application.StartupPath
        If appPath.EndsWith("\bin") Then
            appPath = appPath.Substring(0, appPath.Length - 4)
        End If
        ' Every file in Chars is listed, but only those ending in ".xml" are offered, by file name
        ' without extension.
        charFiles = IO.Directory.GetFiles(appPath & "\Chars")
        For Each s In charFiles
            If IO.Path.GetExtension(s) = ".xml" Then cbChars.Items.Add(IO.Path.GetFileNameWithoutExtension(s))
        Next s
        ' There must be at least one .xml character file, otherwise setting index 0 raises an
        ' exception.
        cbChars.SelectedIndex = 0
    End Sub


    Private Sub btnLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoad.Click
        Dim charFile As String
        ' The previous character is unloaded before a new one takes over picChar.
        If Not character Is Nothing Then
            character.Unload()
            character = Nothing
        End If
        picChar.Image = Nothing
        character = New Character(picChar)
        charFile = appPath & "\Chars\" & cbChars.Text & ".xml"
        ' If loading fails, the new character stays hidden and the animation list is not refilled.
        If Not character.Load(charFile) Then Exit Sub
        ' Animation is enabled before showing, so that showing starts the idle timer Play needs.
        character.EnableAnimation = True
        character.Visible = True
        PopulateAnimations()
    End Sub

    Private Sub PopulateAnimations()
        Dim xNode As Xml.XmlElement

        lstAnim.Items.Clear()
        ' Only direct Animation children of the definition's root element are listed, by their
        ' name attribute.
        For Each xNode In character.Defn.DocumentElement.SelectNodes("Animation")
            lstAnim.Items.Add(xNode.GetAttribute("name"))
        Next
    End Sub

    Private Sub btnPlay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPlay.Click
        If lstAnim.SelectedIndex < 0 Then Exit Sub
        character.Play(CStr(lstAnim.SelectedItem), False)
    End Sub

    Private Sub lstAnim_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstAnim.Click
        ' Clicking an entry plays it at once by reusing the Play handler.
        btnPlay_Click(Nothing, Nothing)
    End Sub

    Private Sub btnMakeDeck_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMakeDeck.Click
        cardMaker = New MakeCardDeck
        cardMaker.CreateCards(appPath & "\Images\Cards\StandardDeck.xml")
    End Sub

    Private Sub btnShowCard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShowCard.Click
        Dim x As Short
        ' The text must convert to a Short, and Make Deck must have been clicked first, since
        ' cardMaker is only created there.
        x = CShort(tCardName.Text)
        picCard.Image = cardMaker.bmCards(x)
    End Sub
End Class
