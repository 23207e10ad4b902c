Partial Class frmCharPick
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
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCan As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents picChar As System.Windows.Forms.PictureBox
    Friend WithEvents lbChars As System.Windows.Forms.ListBox
    Friend WithEvents lvPlayers As System.Windows.Forms.ListView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCan = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.lvPlayers = New System.Windows.Forms.ListView
        Me.picChar = New System.Windows.Forms.PictureBox
        Me.lbChars = New System.Windows.Forms.ListBox
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(16, 176)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(64, 32)
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "Accept"
        '
        'btnCan
        '
        Me.btnCan.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCan.Location = New System.Drawing.Point(272, 176)
        Me.btnCan.Name = "btnCan"
        Me.btnCan.Size = New System.Drawing.Size(64, 32)
        Me.btnCan.TabIndex = 3
        Me.btnCan.Text = "Cancel"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.lvPlayers)
        Me.GroupBox1.Controls.Add(Me.picChar)
        Me.GroupBox1.Controls.Add(Me.lbChars)
        Me.GroupBox1.Location = New System.Drawing.Point(16, 16)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(320, 152)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Select Character For Each Player"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 112)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 32)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Click name twice to edit"
        '
        'lvPlayers
        '
        Me.lvPlayers.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvPlayers.HideSelection = False
        Me.lvPlayers.LabelEdit = True
        Me.lvPlayers.Location = New System.Drawing.Point(8, 24)
        Me.lvPlayers.MultiSelect = False
        Me.lvPlayers.Name = "lvPlayers"
        Me.lvPlayers.Size = New System.Drawing.Size(80, 80)
        Me.lvPlayers.TabIndex = 2
        Me.lvPlayers.View = System.Windows.Forms.View.List
        '
        'picChar
        '
        Me.picChar.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picChar.Location = New System.Drawing.Point(208, 24)
        Me.picChar.Name = "picChar"
        Me.picChar.Size = New System.Drawing.Size(96, 120)
        Me.picChar.TabIndex = 3
        Me.picChar.TabStop = False
        '
        'lbChars
        '
        Me.lbChars.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbChars.ItemHeight = 15
        Me.lbChars.Location = New System.Drawing.Point(96, 24)
        Me.lbChars.Name = "lbChars"
        Me.lbChars.Size = New System.Drawing.Size(96, 109)
        Me.lbChars.TabIndex = 3
        '
        'frmCharPick
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCan
        Me.ClientSize = New System.Drawing.Size(354, 216)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnCan)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCharPick"
        Me.Text = "Select a Character"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
