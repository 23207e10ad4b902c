' Stand-in for the Microsoft Script Control, a Windows COM component that is not on this machine.
' It runs the VBScript that CardEngine.ProduceFinalHTML writes: one assignment a line, whose value
' is a string expression of string literals, &, variables, Replace(), chr(), vbCrlf and member
' chains on the objects given to AddObject (cp.TrickCnt, cp.Player(1).Id), read and written
' through Visual Basic late binding. Any other statement raises an error that names it.
Public Interface ScriptControl
    Property Language() As String
    Sub AddObject(ByVal Name As String, ByVal [Object] As Object, Optional ByVal AddMembers As Boolean = False)
    Sub ExecuteStatement(ByVal Statement As String)
End Interface

Public Class ScriptControlClass
    Implements ScriptControl

    Private pLanguage As String = ""
    Private objects As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
    Private variables As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
    ' The statement being run and the reading position in it.
    Private src As String
    Private pos As Integer

    Public Property Language() As String Implements ScriptControl.Language
        Get
            Return pLanguage
        End Get
        Set(ByVal value As String)
            pLanguage = value
        End Set
    End Property

    Public Sub AddObject(ByVal Name As String, ByVal [Object] As Object, Optional ByVal AddMembers As Boolean = False) Implements ScriptControl.AddObject
        objects(Name) = [Object]
    End Sub

    Public Sub ExecuteStatement(ByVal Statement As String) Implements ScriptControl.ExecuteStatement
        For Each line As String In Statement.Split(New String() {vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
            If line.Trim.Length Then RunAssignment(line)
        Next
    End Sub

    ''' <summary>
    ''' Runs "name = expression" or "object.member = expression".
    ''' </summary>
    Private Sub RunAssignment(ByVal line As String)
        src = line
        pos = 0
        Try
            Dim names As New List(Of String)
            names.Add(ReadName())
            While NextChar() = "."
                pos += 1
                names.Add(ReadName())
            End While
            Expect("=")
            Dim value As Object = ReadExpression()
            If pos < src.Length Then Throw New FormatException()
            If names.Count = 1 Then
                variables(names(0)) = value
            Else
                Dim target As Object = objects(names(0))
                For i As Integer = 1 To names.Count - 2
                    target = CallByName(target, names(i), CallType.Get)
                Next
                CallByName(target, names(names.Count - 1), CallType.Let, value)
            End If
        Catch ex As Exception
            Throw New ApplicationException("Script statement not supported: " & line, ex)
        End Try
    End Sub

    Private Function ReadExpression() As Object
        Dim value As Object = ReadTerm()
        While NextChar() = "&"
            pos += 1
            value = CStr(value) & CStr(ReadTerm())
        End While
        Return value
    End Function

    Private Function ReadTerm() As Object
        Dim c As String = NextChar()
        If c = """" Then
            ' A string literal, in which "" stands for one quote.
            Dim text As New Text.StringBuilder
            pos += 1
            Do
                Dim q As Integer = src.IndexOf(""""c, pos)
                If q < 0 Then Throw New FormatException()
                text.Append(src, pos, q - pos)
                pos = q + 1
                If pos < src.Length AndAlso src(pos) = """"c Then
                    text.Append(""""c)
                    pos += 1
                Else
                    Return text.ToString
                End If
            Loop
        ElseIf c.Length AndAlso Char.IsDigit(c(0)) Then
            Dim start As Integer = pos
            While pos < src.Length AndAlso Char.IsDigit(src(pos))
                pos += 1
            End While
            Return CInt(src.Substring(start, pos - start))
        ElseIf c = "(" Then
            pos += 1
            Dim value As Object = ReadExpression()
            Expect(")")
            Return value
        End If

        Dim name As String = ReadName()
        Select Case name.ToLower
            Case "vbcrlf"
                Return vbCrLf
            Case "chr"
                Return ChrW(CInt(ReadArguments()(0)))
            Case "replace"
                Dim args() As Object = ReadArguments()
                Return Replace(CStr(args(0)), CStr(args(1)), CStr(args(2)))
        End Select
        If Not objects.ContainsKey(name) Then
            Dim value As Object = Nothing
            variables.TryGetValue(name, value)
            Return value
        End If
        ' A member chain such as cp.Player(1).Id, each step read by late binding.
        Dim obj As Object = objects(name)
        While NextChar() = "."
            pos += 1
            Dim member As String = ReadName()
            If NextChar() = "(" Then
                obj = CallByName(obj, member, CallType.Get, ReadArguments())
            Else
                obj = CallByName(obj, member, CallType.Get)
            End If
        End While
        Return obj
    End Function

    Private Function ReadArguments() As Object()
        Dim args As New List(Of Object)
        Expect("(")
        Do
            args.Add(ReadExpression())
            If NextChar() <> "," Then Exit Do
            pos += 1
        Loop
        Expect(")")
        Return args.ToArray
    End Function

    Private Function ReadName() As String
        NextChar()
        Dim start As Integer = pos
        While pos < src.Length AndAlso (Char.IsLetterOrDigit(src(pos)) Or src(pos) = "_"c)
            pos += 1
        End While
        If pos = start Then Throw New FormatException()
        Return src.Substring(start, pos - start)
    End Function

    Private Sub Expect(ByVal c As String)
        If NextChar() <> c Then Throw New FormatException()
        pos += 1
    End Sub

    ''' <summary>
    ''' Skips blanks and gives the next character, or "" at the end of the statement.
    ''' </summary>
    Private Function NextChar() As String
        While pos < src.Length AndAlso Char.IsWhiteSpace(src(pos))
            pos += 1
        End While
        If pos < src.Length Then Return src(pos)
        Return ""
    End Function
End Class
