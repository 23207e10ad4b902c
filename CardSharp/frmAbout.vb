Public Class frmAbout

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Writes straight into the release label and cannot be read back, so set it after construction
    ''' and before showing the dialog.
    ''' </summary>
    Public WriteOnly Property ReleaseNo() As String
        Set(ByVal Value As String)
            labRelease.Text = Value
        End Set
    End Property

    ''' <summary>
    ''' Replaces the "(Unlicensed)" placeholder in the group box.
    ''' </summary>
    Public WriteOnly Property LicenseName() As String
        Set(ByVal Value As String)
            labLicence.Text = Value
        End Set
    End Property

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub

    Private Sub frmAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Centres on the primary screen's working area, e.g. width 1280 minus form 476, halved,
        ' gives Left 402.
        Me.Left = (Screen.PrimaryScreen.WorkingArea.Width - Me.Width) / 2
        Me.Top = (Screen.PrimaryScreen.WorkingArea.Height - Me.Height) / 2
    End Sub
End Class
