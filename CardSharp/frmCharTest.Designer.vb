<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmCharTest
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents cbChars As System.Windows.Forms.ComboBox
    Friend WithEvents lstAnim As System.Windows.Forms.ListBox
    Friend WithEvents btnLoad As System.Windows.Forms.Button
    Friend WithEvents btnPlay As System.Windows.Forms.Button
    Friend WithEvents picChar As System.Windows.Forms.PictureBox
    Friend WithEvents picCard As System.Windows.Forms.PictureBox
    Friend WithEvents btnMakeDeck As System.Windows.Forms.Button
    Friend WithEvents tCardName As System.Windows.Forms.TextBox
    Friend WithEvents btnShowCard As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.cbChars = New System.Windows.Forms.ComboBox
        Me.lstAnim = New System.Windows.Forms.ListBox
        Me.btnLoad = New System.Windows.Forms.Button
        Me.btnPlay = New System.Windows.Forms.Button
        Me.picChar = New System.Windows.Forms.PictureBox
        Me.picCard = New System.Windows.Forms.PictureBox
        Me.btnMakeDeck = New System.Windows.Forms.Button
        Me.tCardName = New System.Windows.Forms.TextBox
        Me.btnShowCard = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'cbChars
        '
        Me.cbChars.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbChars.Location = New System.Drawing.Point(16, 24)
        Me.cbChars.Name = "cbChars"
        Me.cbChars.Size = New System.Drawing.Size(96, 24)
        Me.cbChars.TabIndex = 0
        '
        'lstAnim
        '
        Me.lstAnim.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstAnim.ItemHeight = 16
        Me.lstAnim.Location = New System.Drawing.Point(16, 64)
        Me.lstAnim.Name = "lstAnim"
        Me.lstAnim.Size = New System.Drawing.Size(96, 164)
        Me.lstAnim.TabIndex = 1
        '
        'btnLoad
        '
        Me.btnLoad.Location = New System.Drawing.Point(136, 24)
        Me.btnLoad.Name = "btnLoad"
        Me.btnLoad.Size = New System.Drawing.Size(56, 24)
        Me.btnLoad.TabIndex = 2
        Me.btnLoad.Text = "Load"
        '
        'btnPlay
        '
        Me.btnPlay.Location = New System.Drawing.Point(136, 64)
        Me.btnPlay.Name = "btnPlay"
        Me.btnPlay.Size = New System.Drawing.Size(56, 24)
        Me.btnPlay.TabIndex = 3
        Me.btnPlay.Text = "Play"
        '
        'picChar
        '
        Me.picChar.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picChar.Location = New System.Drawing.Point(136, 112)
        Me.picChar.Name = "picChar"
        Me.picChar.Size = New System.Drawing.Size(100, 120)
        Me.picChar.TabIndex = 4
        Me.picChar.TabStop = False
        '
        'picCard
        '
        Me.picCard.BackColor = System.Drawing.SystemColors.Control
        Me.picCard.Location = New System.Drawing.Point(264, 112)
        Me.picCard.Name = "picCard"
        Me.picCard.Size = New System.Drawing.Size(104, 128)
        Me.picCard.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picCard.TabIndex = 5
        Me.picCard.TabStop = False
        '
        'btnMakeDeck
        '
        Me.btnMakeDeck.Location = New System.Drawing.Point(288, 24)
        Me.btnMakeDeck.Name = "btnMakeDeck"
        Me.btnMakeDeck.Size = New System.Drawing.Size(72, 24)
        Me.btnMakeDeck.TabIndex = 6
        Me.btnMakeDeck.Text = "Make Deck"
        '
        'tCardName
        '
        Me.tCardName.Location = New System.Drawing.Point(272, 72)
        Me.tCardName.Name = "tCardName"
        Me.tCardName.Size = New System.Drawing.Size(32, 20)
        Me.tCardName.TabIndex = 7
        Me.tCardName.Text = "2"
        '
        'btnShowCard
        '
        Me.btnShowCard.Location = New System.Drawing.Point(328, 72)
        Me.btnShowCard.Name = "btnShowCard"
        Me.btnShowCard.Size = New System.Drawing.Size(48, 24)
        Me.btnShowCard.TabIndex = 8
        Me.btnShowCard.Text = "Show"
        '
        'frmCharTest
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(392, 266)
        Me.Controls.Add(Me.btnShowCard)
        Me.Controls.Add(Me.tCardName)
        Me.Controls.Add(Me.btnMakeDeck)
        Me.Controls.Add(Me.picCard)
        Me.Controls.Add(Me.picChar)
        Me.Controls.Add(Me.btnPlay)
        Me.Controls.Add(Me.btnLoad)
        Me.Controls.Add(Me.lstAnim)
        Me.Controls.Add(Me.cbChars)
        Me.Name = "frmCharTest"
        Me.Text = "frmCharTest"
        Me.ResumeLayout(False)

    End Sub

End Class
