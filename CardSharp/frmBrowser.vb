Imports System.Runtime.InteropServices

''' <summary>
''' ComVisible lets script in the embedded page call this form's public methods through
''' ObjectForScripting.
''' </summary>
<System.Runtime.InteropServices.ComVisible(True), System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
Public Class frmBrowser
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Prefix put in front of every path the page passes to ImageFromWeb.
    ''' </summary>
    Private domain As String = "http://www.dkmsoftware.com/"

    Public Event ImageSelected(ByVal url As String)
    Public Event RegistrationComplete(ByVal code As String)

    Private Sub frmBrowser_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Controls the appearance of the webpage in the embedded browser. 
        Browser.WebBrowserShortcutsEnabled = False
        ' With shortcuts and the context menu off, the page itself decides what the user can do.
        Browser.IsWebBrowserContextMenuEnabled = False
        'allows the web pages to run methods in this application
        Browser.ObjectForScripting = Me
    End Sub

    'The following calls are for when a web page calls out to the client program
    Public Sub ImageFromWeb(ByVal url As String)
        ' No separator is added, so the result is the prefix followed directly by url.
        RaiseEvent ImageSelected(domain & url)
    End Sub
    Public Sub CloseMe()
        ' Lets the page dismiss the dialog itself.
        Me.Close()
    End Sub
    Public Sub Registered(ByVal code As String)
        ' Listeners get the code exactly as the page sent it.
        RaiseEvent RegistrationComplete(code)
    End Sub
End Class
