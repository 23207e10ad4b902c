''' <summary>
''' Dialog that edits caller-supplied settings held in its public fields. The Table and Characters
''' tabs are filled on first visit, and changes are written straight into these fields or into the
''' Character objects held on the list items; accept records whether the player confirmed.
''' </summary>
Public Class frmOptions
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Only the Accept button sets this True; Cancel or Escape sets it False, and closing by the
    ''' title bar leaves it unchanged.
    ''' </summary>
    Public accept As Boolean = False
    ''' <summary>
    ''' A bare file name with extension, compared against Path.GetFileName of each texture file.
    ''' </summary>
    Public TableImg As String
    ''' <summary>
    ''' Left Empty, the colour label keeps its designer white.
    ''' </summary>
    Public TableBackColor As Color
    ''' <summary>
    ''' Must hold at least one image and be assigned before the form loads, because Load indexes it
    ''' directly.
    ''' </summary>
    Public bmBack() As Bitmap
    ''' <summary>
    ''' Stays between 0 and bmBack's upper bound while the arrow buttons change it.
    ''' </summary>
    Public selectedBack As Int16
    ''' <summary>
    ''' File i appears as list item i + 1, because item 0 is "None".
    ''' </summary>
    Private textureFiles As String()

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub frmOptions_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TabControl.SelectedTab = Me.tabGen

        picBack.Image = bmBack(selectedBack)
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.accept = False
        Me.Close()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.accept = True
        Me.Close()
    End Sub


    ''' <summary>
    ''' Runs on every click while the Table tab is shown, so the item count guard makes it fill the
    ''' list only once.
    ''' </summary>
    Private Sub PopulateTableTab()
        If Me.lstTextures.Items.Count > 0 Then
            'already set up
            Exit Sub
        End If

        Me.lstTextures.Items.Add("None")
        textureFiles = System.IO.Directory.GetFiles(ClassLibrary.GenLib.AppPath & "\Images\Table")
        For Each f As String In textureFiles
            Me.lstTextures.Items.Add(System.IO.Path.GetFileNameWithoutExtension(f))
            ' For example, TableImg "felt.jpg" matches "...\Images\Table\felt.jpg", and selecting
            ' that row raises SelectedIndexChanged, which loads the preview.
            If System.IO.Path.GetFileName(f) = Me.TableImg Then
                Me.lstTextures.SelectedIndex = Me.lstTextures.Items.Count - 1
            End If
        Next

        'background color
        If Me.TableBackColor.IsEmpty = False Then Me.labBackColor.BackColor = Me.TableBackColor
    End Sub

    ''' <summary>
    ''' Each character file gets its own Character drawing into picPlayer, and files whose Load
    ''' returns False are skipped.
    ''' </summary>
    Private Sub PopulatePlayerTab()
        If Me.lvPlayers.Items.Count > 0 Then
            'already set up
            Exit Sub
        End If

        'get list of all player files, add to list view with char object as tag
        'char object will be first active object, then disposed when tab changes
        Dim c As Character
        Dim li As ListViewItem
        Dim charsFolder As String
        charsFolder = ClassLibrary.GenLib.AppPath & "\Chars"
        For Each f As String In System.IO.Directory.GetFiles(charsFolder)
            'load file, add to list view as character
            If System.IO.Path.GetExtension(f) = ".xml" Then
                c = New Character(Me.picPlayer)
                c.EnableAnimation = False
                If c.Load(f) Then
                    li = New ListViewItem(c.Name)
                    li.Tag = c
                    Me.lvPlayers.Items.Add(li)
                End If
            End If
        Next
        'add voices
        Dim Voice As SpeechLib.ISpeechObjectToken
        ' If SAPI cannot be created or enumerated, a placeholder entry stands in for the voice
        ' list.
        Try
            Dim objVoice As SpeechLib.SpVoice = New SpeechLib.SpVoiceClass
            For Each Voice In objVoice.GetVoices("", "")
                cbVoices.Items.Add(Voice.GetDescription(0))
            Next
        Catch ex As Exception
            cbVoices.Items.Add("(None available)")
        End Try

        ' Selecting the item raises lvPlayers_SelectedIndexChanged, which finds its voice in the
        ' list filled above.
        If Me.lvPlayers.Items.Count > 0 Then Me.lvPlayers.Items(0).Selected = True
    End Sub

    ''' <summary>
    ''' Rows are offset by one from textureFiles: selecting row 3 loads textureFiles(2).
    ''' </summary>
    Private Sub lstTextures_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstTextures.SelectedIndexChanged
        Dim shown As Image = picTexture.BackgroundImage
        If Me.lstTextures.SelectedIndex = 0 Then
            'clear out display
            picTexture.BackgroundImage = Nothing
        Else
            'load into display
            Dim f As String = textureFiles(lstTextures.SelectedIndex - 1)
            picTexture.BackgroundImage = System.Drawing.Image.FromFile(f.Replace("\", "/"))

            'assign file
            Me.TableImg = System.IO.Path.GetFileName(f)
        End If
        ' The preview shown before is released, and its file with it.
        If Not (shown Is Nothing) Then shown.Dispose()
    End Sub

    ''' <summary>
    ''' The voice combo shows the first description containing the character's TTSVoice. For
    ''' example, "Microsoft Anna" selects "Microsoft Anna - English (United States)". The Test
    ''' button is enabled only when some description matches.
    ''' </summary>
    Private Sub lvPlayers_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvPlayers.SelectedIndexChanged
        If Me.lvPlayers.SelectedItems.Count > 0 Then
            Dim li As ListViewItem = Me.lvPlayers.SelectedItems(0)
            Dim c As Character = li.Tag
            c.Refresh()
            c.Visible = True

            'select voice
            Dim description As String
            Me.btnSpeechTest.Enabled = False
            For Each description In Me.cbVoices.Items
                If description.IndexOf(c.TTSVoice) >= 0 Then
                    Me.cbVoices.SelectedItem = description
                    Me.btnSpeechTest.Enabled = True
                    Exit For
                End If
            Next

            'speed
            Me.slideSpeed.Value = c.TTSSpeed
        End If
    End Sub

    Private Sub btnColorPick_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnColorPick.Click
        With Me.ColorDialog
            Dim result As DialogResult = .ShowDialog
            If (result = Windows.Forms.DialogResult.OK) Then
                Me.labBackColor.BackColor = .Color
                Me.TableBackColor = .Color
            End If
        End With
    End Sub

    Private Sub TabControl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl.Click
        ' Tabs are matched by caption, so renaming a tab stops its page from being filled.
        Select Case TabControl.SelectedTab.Text
            Case "Table"
                PopulateTableTab()
            Case "Characters"
                PopulatePlayerTab()
        End Select
    End Sub

    Private Sub btnSpeechTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSpeechTest.Click
        If Me.lvPlayers.SelectedItems.Count = 0 Then Exit Sub
        Dim li As ListViewItem = Me.lvPlayers.SelectedItems(0)
        Dim c As Character = li.Tag
        c.Speak("Spades Hearts Diamonds Clubs 1 2 3 4 5")
    End Sub

    Private Sub cbVoices_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbVoices.SelectedValueChanged
        If Me.lvPlayers.SelectedItems.Count = 0 Then Exit Sub
        Dim li As ListViewItem = Me.lvPlayers.SelectedItems(0)
        Dim c As Character = li.Tag
        ' Stores the whole description, which the substring match above finds again.
        c.TTSVoice = Me.cbVoices.Text
    End Sub

    Private Sub slideSpeed_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles slideSpeed.ValueChanged
        If Me.lvPlayers.SelectedItems.Count = 0 Then Exit Sub
        Dim li As ListViewItem = Me.lvPlayers.SelectedItems(0)
        Dim c As Character = li.Tag
        c.TTSSpeed = CShort(Me.slideSpeed.Value)
    End Sub

    Private Sub btnNextBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNextBack.Click
        ' With three backs (indices 0 to 2), clicking at index 2 does nothing; there is no
        ' wrap-around.
        If selectedBack < (bmBack.GetUpperBound(0)) Then
            selectedBack += 1S
            Me.picBack.Image = Me.bmBack(selectedBack)
        End If
    End Sub

    Private Sub btnPrevBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrevBack.Click
        If selectedBack > 0 Then
            selectedBack -= 1S
            Me.picBack.Image = Me.bmBack(selectedBack)
        End If
    End Sub
End Class
