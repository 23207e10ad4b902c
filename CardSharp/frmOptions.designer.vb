Partial Class frmOptions
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.TabControl = New System.Windows.Forms.TabControl
        Me.tabGen = New System.Windows.Forms.TabPage
        Me.cbShowPlayers = New System.Windows.Forms.CheckBox
        Me.tMyName = New System.Windows.Forms.TextBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.slideBidSpeed = New System.Windows.Forms.TrackBar
        Me.Label5 = New System.Windows.Forms.Label
        Me.slideCardSpeed = New System.Windows.Forms.TrackBar
        Me.Label4 = New System.Windows.Forms.Label
        Me.tabAudio = New System.Windows.Forms.TabPage
        Me.cbEnableSpeech = New System.Windows.Forms.CheckBox
        Me.cbEnableSound = New System.Windows.Forms.CheckBox
        Me.tabTable = New System.Windows.Forms.TabPage
        Me.labBackColor = New System.Windows.Forms.Label
        Me.btnColorPick = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.picTexture = New System.Windows.Forms.PictureBox
        Me.lstTextures = New System.Windows.Forms.ListBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.tabCards = New System.Windows.Forms.TabPage
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.btnNextBack = New System.Windows.Forms.Button
        Me.btnPrevBack = New System.Windows.Forms.Button
        Me.picBack = New System.Windows.Forms.PictureBox
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.rbSizeSmall = New System.Windows.Forms.RadioButton
        Me.rbSizeStd = New System.Windows.Forms.RadioButton
        Me.tabPlayers = New System.Windows.Forms.TabPage
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.slideSpeed = New System.Windows.Forms.TrackBar
        Me.btnSpeechTest = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.cbVoices = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.picPlayer = New System.Windows.Forms.PictureBox
        Me.lvPlayers = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColorDialog = New System.Windows.Forms.ColorDialog
        Me.TabControl.SuspendLayout()
        Me.tabGen.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.slideBidSpeed, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.slideCardSpeed, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabAudio.SuspendLayout()
        Me.tabTable.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.picTexture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabCards.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        CType(Me.picBack, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox4.SuspendLayout()
        Me.tabPlayers.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.slideSpeed, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picPlayer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.Location = New System.Drawing.Point(10, 323)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(86, 28)
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "Accept"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(365, 323)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(86, 28)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "Cancel"
        '
        'TabControl
        '
        Me.TabControl.Controls.Add(Me.tabGen)
        Me.TabControl.Controls.Add(Me.tabAudio)
        Me.TabControl.Controls.Add(Me.tabTable)
        Me.TabControl.Controls.Add(Me.tabCards)
        Me.TabControl.Controls.Add(Me.tabPlayers)
        Me.TabControl.Location = New System.Drawing.Point(10, 9)
        Me.TabControl.Name = "TabControl"
        Me.TabControl.SelectedIndex = 0
        Me.TabControl.Size = New System.Drawing.Size(441, 305)
        Me.TabControl.TabIndex = 4
        '
        'tabGen
        '
        Me.tabGen.Controls.Add(Me.cbShowPlayers)
        Me.tabGen.Controls.Add(Me.tMyName)
        Me.tabGen.Controls.Add(Me.Label10)
        Me.tabGen.Controls.Add(Me.GroupBox3)
        Me.tabGen.Location = New System.Drawing.Point(4, 25)
        Me.tabGen.Name = "tabGen"
        Me.tabGen.Size = New System.Drawing.Size(433, 276)
        Me.tabGen.TabIndex = 3
        Me.tabGen.Text = "General"
        '
        'cbShowPlayers
        '
        Me.cbShowPlayers.Location = New System.Drawing.Point(19, 65)
        Me.cbShowPlayers.Name = "cbShowPlayers"
        Me.cbShowPlayers.Size = New System.Drawing.Size(163, 18)
        Me.cbShowPlayers.TabIndex = 3
        Me.cbShowPlayers.Text = "Show Player Images"
        '
        'tMyName
        '
        Me.tMyName.Location = New System.Drawing.Point(96, 18)
        Me.tMyName.Name = "tMyName"
        Me.tMyName.Size = New System.Drawing.Size(106, 22)
        Me.tMyName.TabIndex = 2
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(19, 18)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(77, 19)
        Me.Label10.TabIndex = 1
        Me.Label10.Text = "My Name"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.slideBidSpeed)
        Me.GroupBox3.Controls.Add(Me.Label5)
        Me.GroupBox3.Controls.Add(Me.slideCardSpeed)
        Me.GroupBox3.Controls.Add(Me.Label4)
        Me.GroupBox3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox3.Location = New System.Drawing.Point(19, 102)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(394, 120)
        Me.GroupBox3.TabIndex = 0
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Speed"
        '
        'slideBidSpeed
        '
        Me.slideBidSpeed.Location = New System.Drawing.Point(86, 65)
        Me.slideBidSpeed.Minimum = -10
        Me.slideBidSpeed.Name = "slideBidSpeed"
        Me.slideBidSpeed.Size = New System.Drawing.Size(298, 56)
        Me.slideBidSpeed.TabIndex = 3
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(10, 74)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(67, 18)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "Bidding:"
        '
        'slideCardSpeed
        '
        Me.slideCardSpeed.Location = New System.Drawing.Point(86, 18)
        Me.slideCardSpeed.Minimum = -10
        Me.slideCardSpeed.Name = "slideCardSpeed"
        Me.slideCardSpeed.Size = New System.Drawing.Size(298, 56)
        Me.slideCardSpeed.TabIndex = 1
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(10, 28)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(76, 18)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Card Play:"
        '
        'tabAudio
        '
        Me.tabAudio.Controls.Add(Me.cbEnableSpeech)
        Me.tabAudio.Controls.Add(Me.cbEnableSound)
        Me.tabAudio.Location = New System.Drawing.Point(4, 25)
        Me.tabAudio.Name = "tabAudio"
        Me.tabAudio.Size = New System.Drawing.Size(433, 276)
        Me.tabAudio.TabIndex = 1
        Me.tabAudio.Text = "Audio"
        '
        'cbEnableSpeech
        '
        Me.cbEnableSpeech.Location = New System.Drawing.Point(19, 46)
        Me.cbEnableSpeech.Name = "cbEnableSpeech"
        Me.cbEnableSpeech.Size = New System.Drawing.Size(135, 28)
        Me.cbEnableSpeech.TabIndex = 1
        Me.cbEnableSpeech.Text = "Enable Speech"
        '
        'cbEnableSound
        '
        Me.cbEnableSound.Checked = True
        Me.cbEnableSound.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbEnableSound.Location = New System.Drawing.Point(19, 18)
        Me.cbEnableSound.Name = "cbEnableSound"
        Me.cbEnableSound.Size = New System.Drawing.Size(163, 19)
        Me.cbEnableSound.TabIndex = 0
        Me.cbEnableSound.Text = "Enable Sound Effects"
        '
        'tabTable
        '
        Me.tabTable.Controls.Add(Me.labBackColor)
        Me.tabTable.Controls.Add(Me.btnColorPick)
        Me.tabTable.Controls.Add(Me.GroupBox1)
        Me.tabTable.Controls.Add(Me.Label1)
        Me.tabTable.Location = New System.Drawing.Point(4, 25)
        Me.tabTable.Name = "tabTable"
        Me.tabTable.Size = New System.Drawing.Size(433, 276)
        Me.tabTable.TabIndex = 0
        Me.tabTable.Text = "Table"
        '
        'labBackColor
        '
        Me.labBackColor.BackColor = System.Drawing.Color.White
        Me.labBackColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.labBackColor.Location = New System.Drawing.Point(144, 194)
        Me.labBackColor.Name = "labBackColor"
        Me.labBackColor.Size = New System.Drawing.Size(77, 28)
        Me.labBackColor.TabIndex = 6
        '
        'btnColorPick
        '
        Me.btnColorPick.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnColorPick.Location = New System.Drawing.Point(240, 194)
        Me.btnColorPick.Name = "btnColorPick"
        Me.btnColorPick.Size = New System.Drawing.Size(58, 28)
        Me.btnColorPick.TabIndex = 5
        Me.btnColorPick.Text = "Pick"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.picTexture)
        Me.GroupBox1.Controls.Add(Me.lstTextures)
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox1.Location = New System.Drawing.Point(19, 9)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(375, 166)
        Me.GroupBox1.TabIndex = 4
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Table Image"
        '
        'picTexture
        '
        Me.picTexture.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picTexture.Location = New System.Drawing.Point(182, 28)
        Me.picTexture.Name = "picTexture"
        Me.picTexture.Size = New System.Drawing.Size(144, 120)
        Me.picTexture.TabIndex = 1
        Me.picTexture.TabStop = False
        '
        'lstTextures
        '
        Me.lstTextures.ItemHeight = 16
        Me.lstTextures.Location = New System.Drawing.Point(19, 28)
        Me.lstTextures.Name = "lstTextures"
        Me.lstTextures.Size = New System.Drawing.Size(135, 100)
        Me.lstTextures.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(19, 194)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(115, 18)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Background Color"
        '
        'tabCards
        '
        Me.tabCards.Controls.Add(Me.GroupBox5)
        Me.tabCards.Controls.Add(Me.GroupBox4)
        Me.tabCards.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tabCards.Location = New System.Drawing.Point(4, 25)
        Me.tabCards.Name = "tabCards"
        Me.tabCards.Size = New System.Drawing.Size(433, 276)
        Me.tabCards.TabIndex = 4
        Me.tabCards.Text = "Cards"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.btnNextBack)
        Me.GroupBox5.Controls.Add(Me.btnPrevBack)
        Me.GroupBox5.Controls.Add(Me.picBack)
        Me.GroupBox5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox5.Location = New System.Drawing.Point(221, 9)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(163, 249)
        Me.GroupBox5.TabIndex = 1
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Card Back"
        '
        'btnNextBack
        '
        Me.btnNextBack.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnNextBack.Location = New System.Drawing.Point(115, 203)
        Me.btnNextBack.Name = "btnNextBack"
        Me.btnNextBack.Size = New System.Drawing.Size(29, 28)
        Me.btnNextBack.TabIndex = 2
        Me.btnNextBack.Text = ">"
        '
        'btnPrevBack
        '
        Me.btnPrevBack.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnPrevBack.Location = New System.Drawing.Point(19, 203)
        Me.btnPrevBack.Name = "btnPrevBack"
        Me.btnPrevBack.Size = New System.Drawing.Size(29, 28)
        Me.btnPrevBack.TabIndex = 1
        Me.btnPrevBack.Text = "<"
        '
        'picBack
        '
        Me.picBack.BackColor = System.Drawing.Color.Transparent
        Me.picBack.Location = New System.Drawing.Point(19, 28)
        Me.picBack.Name = "picBack"
        Me.picBack.Size = New System.Drawing.Size(120, 161)
        Me.picBack.TabIndex = 0
        Me.picBack.TabStop = False
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.rbSizeSmall)
        Me.GroupBox4.Controls.Add(Me.rbSizeStd)
        Me.GroupBox4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox4.Location = New System.Drawing.Point(10, 18)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(182, 102)
        Me.GroupBox4.TabIndex = 0
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Card Size"
        '
        'rbSizeSmall
        '
        Me.rbSizeSmall.Location = New System.Drawing.Point(10, 55)
        Me.rbSizeSmall.Name = "rbSizeSmall"
        Me.rbSizeSmall.Size = New System.Drawing.Size(163, 28)
        Me.rbSizeSmall.TabIndex = 1
        Me.rbSizeSmall.Text = "Small (for 800x600)"
        '
        'rbSizeStd
        '
        Me.rbSizeStd.Checked = True
        Me.rbSizeStd.Location = New System.Drawing.Point(10, 28)
        Me.rbSizeStd.Name = "rbSizeStd"
        Me.rbSizeStd.Size = New System.Drawing.Size(105, 27)
        Me.rbSizeStd.TabIndex = 0
        Me.rbSizeStd.TabStop = True
        Me.rbSizeStd.Text = "Standard"
        '
        'tabPlayers
        '
        Me.tabPlayers.Controls.Add(Me.GroupBox2)
        Me.tabPlayers.Controls.Add(Me.picPlayer)
        Me.tabPlayers.Controls.Add(Me.lvPlayers)
        Me.tabPlayers.Location = New System.Drawing.Point(4, 25)
        Me.tabPlayers.Name = "tabPlayers"
        Me.tabPlayers.Size = New System.Drawing.Size(433, 276)
        Me.tabPlayers.TabIndex = 2
        Me.tabPlayers.Text = "Characters"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.slideSpeed)
        Me.GroupBox2.Controls.Add(Me.btnSpeechTest)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.cbVoices)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox2.Location = New System.Drawing.Point(259, 9)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(154, 194)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Speech"
        '
        'slideSpeed
        '
        Me.slideSpeed.Location = New System.Drawing.Point(10, 102)
        Me.slideSpeed.Minimum = -10
        Me.slideSpeed.Name = "slideSpeed"
        Me.slideSpeed.Size = New System.Drawing.Size(134, 56)
        Me.slideSpeed.TabIndex = 5
        '
        'btnSpeechTest
        '
        Me.btnSpeechTest.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnSpeechTest.Location = New System.Drawing.Point(29, 157)
        Me.btnSpeechTest.Name = "btnSpeechTest"
        Me.btnSpeechTest.Size = New System.Drawing.Size(86, 28)
        Me.btnSpeechTest.TabIndex = 4
        Me.btnSpeechTest.Text = "Test"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(10, 83)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(66, 19)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Speed"
        '
        'cbVoices
        '
        Me.cbVoices.Location = New System.Drawing.Point(10, 46)
        Me.cbVoices.Name = "cbVoices"
        Me.cbVoices.Size = New System.Drawing.Size(134, 24)
        Me.cbVoices.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(10, 28)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(48, 18)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Voice"
        '
        'picPlayer
        '
        Me.picPlayer.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picPlayer.Cursor = System.Windows.Forms.Cursors.Cross
        Me.picPlayer.Location = New System.Drawing.Point(125, 18)
        Me.picPlayer.Name = "picPlayer"
        Me.picPlayer.Size = New System.Drawing.Size(120, 139)
        Me.picPlayer.TabIndex = 1
        Me.picPlayer.TabStop = False
        '
        'lvPlayers
        '
        Me.lvPlayers.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.lvPlayers.FullRowSelect = True
        Me.lvPlayers.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lvPlayers.HideSelection = False
        Me.lvPlayers.Location = New System.Drawing.Point(10, 18)
        Me.lvPlayers.MultiSelect = False
        Me.lvPlayers.Name = "lvPlayers"
        Me.lvPlayers.Size = New System.Drawing.Size(96, 139)
        Me.lvPlayers.TabIndex = 0
        Me.lvPlayers.UseCompatibleStateImageBehavior = False
        Me.lvPlayers.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Width = 70
        '
        'frmOptions
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 15)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(470, 371)
        Me.Controls.Add(Me.TabControl)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmOptions"
        Me.Text = "General Preferences"
        Me.TabControl.ResumeLayout(False)
        Me.tabGen.ResumeLayout(False)
        Me.tabGen.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.slideBidSpeed, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.slideCardSpeed, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabAudio.ResumeLayout(False)
        Me.tabTable.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.picTexture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabCards.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        CType(Me.picBack, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox4.ResumeLayout(False)
        Me.tabPlayers.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.slideSpeed, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picPlayer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TabControl As System.Windows.Forms.TabControl
    Friend WithEvents tabTable As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lstTextures As System.Windows.Forms.ListBox
    Friend WithEvents picTexture As System.Windows.Forms.PictureBox
    Friend WithEvents ColorDialog As System.Windows.Forms.ColorDialog
    Friend WithEvents btnColorPick As System.Windows.Forms.Button
    Friend WithEvents tabAudio As System.Windows.Forms.TabPage
    Friend WithEvents tabPlayers As System.Windows.Forms.TabPage
    Friend WithEvents lvPlayers As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents picPlayer As System.Windows.Forms.PictureBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cbVoices As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnSpeechTest As System.Windows.Forms.Button
    Friend WithEvents slideSpeed As System.Windows.Forms.TrackBar
    Friend WithEvents cbEnableSpeech As System.Windows.Forms.CheckBox
    Friend WithEvents cbEnableSound As System.Windows.Forms.CheckBox
    Friend WithEvents tabGen As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents slideCardSpeed As System.Windows.Forms.TrackBar
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents slideBidSpeed As System.Windows.Forms.TrackBar
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents tMyName As System.Windows.Forms.TextBox
    Friend WithEvents cbShowPlayers As System.Windows.Forms.CheckBox
    Friend WithEvents tabCards As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents rbSizeStd As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents btnPrevBack As System.Windows.Forms.Button
    Friend WithEvents btnNextBack As System.Windows.Forms.Button
    Friend WithEvents picBack As System.Windows.Forms.PictureBox
    Friend WithEvents rbSizeSmall As System.Windows.Forms.RadioButton
    Friend WithEvents labBackColor As System.Windows.Forms.Label

End Class
