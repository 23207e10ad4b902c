<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmGameSelect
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
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lstGames As System.Windows.Forms.ListBox
    Friend WithEvents btnPlay As System.Windows.Forms.Button
    Friend WithEvents btnCan As System.Windows.Forms.Button
    Friend WithEvents labDescrip As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.lstGames = New System.Windows.Forms.ListBox
        Me.btnPlay = New System.Windows.Forms.Button
        Me.btnCan = New System.Windows.Forms.Button
        Me.labDescrip = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Select Game:"
        '
        'lstGames
        '
        Me.lstGames.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstGames.ItemHeight = 16
        Me.lstGames.Location = New System.Drawing.Point(16, 40)
        Me.lstGames.Name = "lstGames"
        Me.lstGames.Size = New System.Drawing.Size(104, 164)
        Me.lstGames.TabIndex = 1
        '
        'btnPlay
        '
        Me.btnPlay.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnPlay.Location = New System.Drawing.Point(136, 184)
        Me.btnPlay.Name = "btnPlay"
        Me.btnPlay.Size = New System.Drawing.Size(88, 24)
        Me.btnPlay.TabIndex = 2
        Me.btnPlay.Text = "Play"
        '
        'btnCan
        '
        Me.btnCan.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCan.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCan.Location = New System.Drawing.Point(296, 184)
        Me.btnCan.Name = "btnCan"
        Me.btnCan.Size = New System.Drawing.Size(80, 24)
        Me.btnCan.TabIndex = 3
        Me.btnCan.Text = "Cancel"
        '
        'labDescrip
        '
        Me.labDescrip.BackColor = System.Drawing.Color.White
        Me.labDescrip.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.labDescrip.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.labDescrip.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labDescrip.Location = New System.Drawing.Point(136, 40)
        Me.labDescrip.Name = "labDescrip"
        Me.labDescrip.Size = New System.Drawing.Size(240, 136)
        Me.labDescrip.TabIndex = 4
        '
        'frmGameSelect
        '
        Me.AcceptButton = Me.btnPlay
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCan
        Me.ClientSize = New System.Drawing.Size(394, 224)
        Me.Controls.Add(Me.labDescrip)
        Me.Controls.Add(Me.btnCan)
        Me.Controls.Add(Me.btnPlay)
        Me.Controls.Add(Me.lstGames)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmGameSelect"
        Me.Text = "CardSharp - Select Game"
        Me.ResumeLayout(False)

    End Sub

End Class
