' Stand-in for the SAPI 5 speech type library (SpeechLib), which is Windows only. It hands speech to
' Debian's espeak-ng: one voice token per voice that "espeak-ng --voices" lists, and none where
' espeak-ng is not installed, so callers see no voices and turn speech off.
Public Interface ISpeechObjectToken
    Function GetDescription(Optional ByVal Locale As Integer = 0) As String
End Interface

Public Class SpObjectToken
    Implements ISpeechObjectToken

    ' The espeak-ng voice file (such as gmw/en) and its description (such as English (en)).
    Friend Id As String
    Private description As String

    Friend Sub New(ByVal id As String, ByVal description As String)
        Me.Id = id
        Me.description = description
    End Sub

    Public Function GetDescription(Optional ByVal Locale As Integer = 0) As String Implements ISpeechObjectToken.GetDescription
        Return description
    End Function
End Class

Public Class SpVoice

    Private pVoice As SpObjectToken
    ''' <summary>
    ''' SAPI rate from -10 to 10; 0 is espeak-ng's normal 175 words a minute.
    ''' </summary>
    Public Rate As Integer

    Public Property Voice() As SpObjectToken
        Get
            Return pVoice
        End Get
        Set(ByVal value As SpObjectToken)
            pVoice = value
        End Set
    End Property

    Public Function GetVoices(Optional ByVal RequiredAttributes As String = "", Optional ByVal OptionalAttributes As String = "") As List(Of SpObjectToken)
        Dim voices As New List(Of SpObjectToken)
        Dim output As String = RunEspeak("--voices")
        ' Columns: Pty Language Age/Gender VoiceName File Other Languages, after a heading line.
        For Each line As String In output.Split(New Char() {ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
            Dim cols() As String = line.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
            If cols.Length >= 5 AndAlso cols(0) <> "Pty" Then
                voices.Add(New SpObjectToken(cols(4), cols(3).Replace("_", " ") & " (" & cols(1) & ")"))
            End If
        Next
        Return voices
    End Function

    ''' <summary>
    ''' Speaks the text and returns when it has been spoken.
    ''' </summary>
    Public Function Speak(ByVal Text As String, Optional ByVal Flags As Integer = 0) As Integer
        Dim args As String = "-s " & (175 + Rate * 15)
        If pVoice IsNot Nothing Then args &= " -v " & pVoice.Id
        RunEspeak(args & " """ & Text.Replace("""", "") & """")
        Return 0
    End Function

    ''' <summary>
    ''' Runs espeak-ng and gives what it printed, or "" when it cannot be started.
    ''' </summary>
    Private Function RunEspeak(ByVal args As String) As String
        Try
            Dim info As New ProcessStartInfo("espeak-ng", args)
            info.UseShellExecute = False
            info.RedirectStandardOutput = True
            Using p As Process = Process.Start(info)
                Dim output As String = p.StandardOutput.ReadToEnd()
                p.WaitForExit()
                Return output
            End Using
        Catch ex As ComponentModel.Win32Exception
            Return ""
        End Try
    End Function
End Class

Public Class SpVoiceClass
    Inherits SpVoice
End Class
