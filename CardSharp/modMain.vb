Module modMain

    Public frmMain As MainForm

    <STAThread()> _
    Sub Main()
        frmMain = New MainForm
        frmMain.Show()
        frmMain.WindowState = FormWindowState.Maximized
        ' With no form argument the message loop keeps running after MainForm closes, until
        ' Application.Exit or ExitThread is called.
        Call Application.Run()
    End Sub

End Module
