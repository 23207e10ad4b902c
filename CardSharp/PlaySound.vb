Option Strict On

Imports System.IO
Imports System.Windows.Forms

''' <summary>
''' General class for playing sounds from a file
''' or from a resource file.
''' </summary>
Public Class PlaySound

    ''' <summary>
    ''' The ANSI alias passes the file name as an ANSI string.
    ''' </summary>
    Private Declare Function sndPlaySound Lib "winmm.dll" Alias "sndPlaySoundA" _
        (ByVal lpszSoundName As String, ByVal uFlags As Integer) As Integer

    ''' <summary>
    ''' Flags are combined by addition or Or: SND_ASYNC returns at once, and SND_MEMORY says the
    ''' first argument is a sound image in memory.
    ''' </summary>
    Public Const SND_ASYNC As Integer = &H1
    Public Const SND_MEMORY As Integer = &H4

    Private Declare Function PlaySoundData Lib "winmm.dll" Alias "PlaySound" (ByVal data As Byte(), ByVal hMod As IntPtr, ByVal dwFlags As Integer) As Boolean


    ''' <summary>
    ''' Plays a wav file.
    ''' </summary>
    ''' <param name="fName">The name, inc. path of the file to be played</param>
    Public Shared Function PlayWavFile(ByVal fname As String) As Object
        ' SoundPlayer.Play always returns immediately
        Call New System.Media.SoundPlayer(fname).Play()
    End Function
    ''' <summary>
    ''' Plays a wav file resource.
    ''' </summary>
    ''' <param name="wav">The name of the resource to be played</param>
    ''' <remarks>
    ''' If the file is added to the application as an embedded resource,
    ''' the name required is assembly name + '.' + relative path within project directory space.
    ''' </remarks>
    Public Shared Function PlayWavResource(ByVal wav As String) As Object
        ' play sounds which are embedded in current executing assembly
        Try
            ' The resource name is the assembly name + "." + wav. If no such resource exists, s is
            ' Nothing and the CanRead check throws. The empty Catch swallows that, so nothing
            ' plays and both functions return Nothing.
            Dim n As String = System.Reflection.Assembly.GetExecutingAssembly().GetName().Name.ToString
            Dim s As Stream = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(n + "." + wav)
            If s.CanRead Then
                ' A VB array bound is its top index, so this allocates Length + 1 bytes.
                Dim b(CInt(s.Length)) As Byte
                s.Read(b, 0, CInt(Int(s.Length)))
                s.Close()
                ' SoundPlayer.Play plays the byte buffer and returns at once.
                Call New System.Media.SoundPlayer(New MemoryStream(b)).Play()
            End If
        Catch e As Exception
        End Try
    End Function

End Class
