Imports System.IO      'for file functions 
Imports System.Net     'for web access functions 
Imports System.Reflection

''' <summary>
''' Every member is Shared and the class holds no fields, so calls need no setup and share no state;
''' most failures come back as an empty string or zero rather than an exception, and PutFile is the
''' one routine that raises its own error.
''' </summary>
Public Class GenLib


    ' =====================================================================================
    '  AppPath - Return the path where the running application is located
    ' =====================================================================================
    Public Shared Function AppPath() As String
        'Return path to executing assembly without filename
        Dim path As String = System.IO.Path.GetDirectoryName(Assembly.GetExecutingAssembly.GetName.CodeBase)

        'CodeBase is in URL format so remove the protocol and server parts 
        If path.StartsWith("file:\") Then path = path.Substring(6)
        If path.StartsWith("file:/") Then path = path.Substring(5)

        'Remove the bin folder from the end of the path
        If path.EndsWith("\bin") Then path = path.Substring(0, path.Length - 4)
        ' Assembly CodeBase is a URI, and the code expects GetDirectoryName to turn it into a form
        ' like file:\C:\App\bin; removing six characters and the trailing \bin then gives C:\App.
        ' Under Mono the URI gives file:/App, and removing five characters gives /App.
        Return path
    End Function   'AppPath()


    ' =====================================================================================
    '   AppendFile - Add some text to the end of a text file
    ' =====================================================================================
    Public Shared Sub AppendFile(ByVal fname As String, ByVal txt As String)
        ' Any error, such as a missing folder or a locked file, jumps to errtrap, so the text is
        ' silently not written and the caller gets no indication.
        On Error GoTo errtrap
        ' File.AppendText creates the file when it does not exist, so the first call for a new
        ' name starts a fresh file.
        Dim w As StreamWriter = File.AppendText(fname)
        w.Write(txt)
        w.Flush()
        w.Close()
' The normal path also runs into this label; nothing follows it, so success and failure both just
' return.
errtrap:
    End Sub 'AppendFile


    ' =====================================================================================
    '   CountStr - count the number of occurrences of a delimiter in a string. This is 
    '              useful when parsing strings which contain delimiters.
    ' =====================================================================================
    Public Shared Function CountStr(ByVal source As String, ByVal Delim As String) As Short
        ' An empty source gives 0, while any non-empty source gives at least 1, because the result
        ' counts elements rather than delimiters.
        If Len(source) = 0 Then
            Return 0
        Else
            ' Starting at 1 makes the result the number of delimited elements: for "a,b,c" with
            ' "," the two commas give 3.
            CountStr = 1
            Dim i As Integer
            For i = 1 To Len(source)
                ' The comparison takes one source character at a time, so only a single-character
                ' Delim can ever match.
                If Mid(source, i, 1) = Delim Then CountStr = CountStr + 1
            Next
        End If
    End Function 'CountStr


    ' ==================================================================================================================
    ' DynExt - extract a DYN string element from a source DYN string. This function is different from an ordinary Extract
    '          in that the supplied element no. and AM, VM and SVM mark counts are assumed to be the total number of 
    '          delimiters required to find the given element, not the number of the element within the group. Here is
    '          an example;
    '
    '          DYNEXT(TXT, 10, 2, 1) will extract MV 1 of SV 2 of the 10th field of the string
    '
    '          In contrast, EXTRACT(TXT, 10, "þ", 0)  means extract the nth AM of the DYN string TXT. This will not 
    '          change as you increase the number of Value Marks (for example)
    '
    ' ==================================================================================================================
    Public Shared Function DynExt(ByVal source As String, ByVal amc As Short, Optional ByVal vmc As Short = 0, Optional ByVal svmc As Short = 0) As String
        ' DynExt walks one pointer through the string in three stages (field marks þ, then value
        ' marks ý, then subvalue marks ü) and then copies characters up to the end mark of the
        ' deepest level requested.
        Dim nextdelim As Char         'next delimiter code
        Dim i As Short                'current delimiter counter
        Dim nextchar As Char          'next character of the element
        Dim endchar As Char           'the mark that ends the element
        Dim textlen As Integer

        ' First we need to move the start pointer to the start of the required field
        textlen = Len(source)
        i = 1
        ' ptr is a 1-based character position for Mid, and i counts the marks passed; both start
        ' at 1 so a count of 1 means the first element and skips nothing.
        Dim ptr As Integer = 1
        Dim result As String = ""
        While i < amc                 '(am, 0, 0)
            If Mid(source, ptr, 1) = "þ" Then i = i + 1
            ptr = ptr + 1
            ' Running off the end before enough field marks are found means the field does not
            ' exist, and the empty result is returned.
            If ptr > textlen Then Return result
        End While

        ' Now move the pointer to the required MV (if required)
        i = 1
        ' With vmc 0 or 1 this loop is skipped and the pointer stays at the start of the field.
        While (i < vmc)               '(am, vm, 0)
            nextdelim = CChar(Mid(source, ptr, 1))
            If nextdelim = "ý"c Then
                i = i + 1
            ElseIf nextdelim > "ý"c Then
                Return result             ' gone past included delimiters
            End If
            ptr = ptr + 1
            If ptr > textlen Then Return result
        End While

        ' Now move the pointer to the required SV (if required)
        i = 1
        While (i < svmc)              '(am, vm, svm)
            nextdelim = CChar(Mid(source, ptr, 1))
            If nextdelim = "ü"c Then
                i = i + 1
            ElseIf nextdelim > "ü"c Then
                Return result             ' gone past included delimiters
            End If
            ptr = ptr + 1
            If ptr > textlen Then Return result
        End While


        ' Set the mark char we are searching for
        If svmc Then
            ' The deepest level requested picks the end mark: ü when a subvalue was asked for, ý
            ' for a value, otherwise þ.
            endchar = "ü"c
        ElseIf vmc Then
            endchar = "ý"c
        Else
            endchar = "þ"c
        End If

        ' Now build result string from the starting pointer
        Do
            nextchar = CChar(Mid(source, ptr, 1))
            ' Because of the mark order, the copy stops at the end mark or at any higher-level
            ' mark. Tracing DynExt("aþbýc", 2, 2): the pointer passes þ and ý, reaches position 5
            ' and copies "c".
            If nextchar >= endchar Then Exit Do
            result &= nextchar
            ptr = ptr + 1
        Loop While ptr <= textlen

        DynExt = result
    End Function 'DynExt


    ' =====================================================================================
    '   Extract - Extract a DYN substring from a string. Use similar to Unidata BASIC
    '             Note the use of the (real) DYN char þ 
    ' =====================================================================================
    Public Shared Function Extract(ByVal source As String, ByVal elem As Short, ByVal Delim As String, _
                            Optional ByVal Startpos As Integer = 0, Optional ByVal EndPos As Integer = 0) As String
        Dim i As Integer
        Dim sourcelen As Integer

        sourcelen = Len(source)
        i = 1
        Dim ptr As Integer = 1
        ' Element numbers 0 and 1 both give the first element, because the loop needs i < elem to
        ' move at all; a delimiter of several characters, such as vbCrLf, is stepped over whole.
        While i < elem
            If Mid(source, ptr, Len(Delim)) = Delim Then i = i + 1 : ptr = ptr + Len(Delim) - 1
            ptr = ptr + 1
            If ptr > sourcelen Then Exit While
        End While
        Startpos = ptr - 1

        ' Asking beyond the last element gives "", as does asking for the empty element after a
        ' trailing delimiter, since the pointer has then passed the end.
        If ptr > sourcelen Then                   ' no such element (element number too big)
            Extract = ""
            EndPos = sourcelen + 1
        Else
            ' The element runs from ptr up to the next delimiter: Extract("aþbþc", 2, "þ") stops
            ' at position 4 and returns "b".
            EndPos = InStr(ptr, source, Delim)      ' end of element will be the delimiter
            If EndPos > 0 Then
                Extract = Mid(source, ptr, EndPos - ptr)
            Else
                ' With no further delimiter, the element is the remainder of the string.
                Extract = Mid(source, ptr)            ' last DYN element
                EndPos = sourcelen + 1
            End If
        End If

    End Function    'Extract


    ' =====================================================================================
    '   FindStr - find the nth occurrence of a substring within another string. Use this 
    '             Function instead of InStr (to show the intention of the call).
    ' =====================================================================================
    Public Shared Function FindStr(ByVal SearchIn As String, ByVal SearchFor As String, Optional ByVal Occurrence As Short = 1) As Integer
        Dim occurs As Short = Occurrence
        ' An Occurrence of 0 is treated as a request for the first match.
        If occurs = 0 Then occurs = 1
        Dim startpos As Integer = 1
        Dim pos As Integer = 0
        Do Until occurs = 0
            pos = InStr(startpos, SearchIn, SearchFor)
            If pos = 0 Then Exit Do
            occurs = occurs - 1
            ' The next search starts after the whole match, so matches never overlap; in "aaa",
            ' the second "aa" is not found.
            startpos = pos + Len(SearchFor)
        Loop
        ' The result is 1-based; FindStr("a,b,c", ",", 2) finds 2, then 4, and returns 4. If there
        ' are fewer matches than asked for, the result is 0.
        FindStr = pos
    End Function    'FindStr


    ' =====================================================================================
    '   FileExists - return True if the given file exists
    ' =====================================================================================
    Public Shared Function FileExists(ByVal fname As String) As Boolean
        Return (File.Exists(fname))
    End Function


    ' =====================================================================================
    '   GetFile - return contents of file in string. If the filename starts with 'http' then
    '      logic is invoked to get the page from the Web site. Otherwise file is taken from
    '      the OS file system. Return contents in string
    ' =====================================================================================
    'Note: when requesting server is offline, this call takes about 1 sec to return a null
    'string. There is no way to set a timeout on this call.
    Public Shared Function GetFile(ByVal fname As String) As String
        ' The check is case-insensitive and only looks at the first four characters, so any name
        ' starting with http goes to GetWebPage as a plain GET with no posted data.
        If LCase(Left(fname, 4)) = "http" Then
            GetFile = GetWebPage(fname)
        Else
            Try
                If fname.StartsWith("file://") Then fname = fname.Substring(7)
                Using r As StreamReader = New StreamReader(fname)
                    GetFile = r.ReadToEnd
                End Using
            Catch ex As Exception      'file not found or some other error
                ' A missing or unreadable file gives "", the same as an empty file, so callers
                ' cannot tell the two apart.
                Return ""
            End Try
        End If
    End Function    'GetFile


    ' =====================================================================================
    '   GetWebPage - given a URL and optional data, create a web line Post instruction, 
    '       return contents in string.
    ' =====================================================================================
    Public Shared Function GetWebPage(ByVal URL As String, Optional ByVal data As String = "") As String
        'Note: when requesting server is offline, this call takes about 1 sec to return a null
        'string. There is no way to set a timeout on this call.
        Dim req As HttpWebRequest = WebRequest.Create(URL)
        Dim resp As HttpWebResponse
        Dim r As StreamReader

        ' When data is empty the request stays a GET; any exception, including the WebException
        ' that GetResponse raises for an error status, ends in the Catch and gives "".
        Try
            ' Post the URL params
            If Len(data) Then
                req.Method = "POST"
                ' The data is written exactly as passed, so the caller must already have
                ' form-encoded it as name=value pairs joined by &.
                req.ContentType = "application/x-www-form-urlencoded"
                req.ContentLength = data.Length
                Dim w As StreamWriter = New StreamWriter(req.GetRequestStream())
                w.Write(data)
                w.Close()
            End If

            ' Read the response
            resp = req.GetResponse()
            ' The whole response body is read into memory at once and returned as one string.
            r = New StreamReader(resp.GetResponseStream())
            GetWebPage = r.ReadToEnd
            r.Close()
            resp.Close()
        Catch ex As Exception
            Return ""
        End Try
    End Function    'GetWebPage


    ' =====================================================================================
    '   GetFileName - return just the filename component of a fully qualified path
    ' =====================================================================================
    Public Shared Function GetFileName(ByVal path As String) As String
        Return (System.IO.Path.GetFileName(path))
    End Function 'GetFileName


    ' =====================================================================================
    '   GetFileList - Get a list of files matching the given search string
    'Returns filenames as a delimited list. Delim is VB constant like vbCrLf
    '   optionally searching subdirectories too (SubDirSearch)
    ' =====================================================================================
    Public Shared Function GetFileList(ByVal filepat As String, Optional ByVal SubDirSearch As Boolean = False, _
            Optional ByVal Delim As String = vbCrLf) As String
        Dim fname As String
        Dim pat As String
        Dim SubDir As String
        Dim obj As Object
        Dim colSub As Collection
        Dim substr As String
        Dim filenames As String = ""
        Dim wkdir As String
        ' Returned names are built as full paths from the folder part of the pattern, e.g.
        ' "C:\Data\*.csv" gives a wkdir of "C:\Data\"; a pattern without one gives bare names.
        wkdir = GetPath(filepat)
        If Len(wkdir) Then wkdir &= "\"
        'Get matching filenames in starting dir
        fname = Dir(filepat, 0)
        ' Dir with attribute 0 returns normal files only; each later Dir() call with no arguments
        ' continues the same search.
        Do While Len(fname)
            filenames = filenames & wkdir & fname & Delim
            fname = Dir()
        Loop
        If Len(filenames) Then
            ' The extra delimiter after the last name is removed, so the list is
            ' delimiter-separated with nothing trailing.
            filenames = Left(filenames, Len(filenames) - Len(Delim))
        End If
        ' And also in subdirs
        If SubDirSearch Then
            pat = GetFileName(filepat)
            ' Subfolder names are collected before any recursion, because the recursive call
            ' starts a new Dir search and would reset the enumeration still in progress here.
            colSub = New Collection
            SubDir = Dir(wkdir, vbDirectory)
            Do While Len(SubDir)
                If Not (SubDir = "." Or SubDir = "..") Then
                    ' Dir with vbDirectory also returns ordinary files, so the attribute test
                    ' keeps only real folders.
                    If (GetAttr(wkdir & SubDir) And vbDirectory) = vbDirectory Then
                        colSub.Add(SubDir)
                    End If
                End If
                SubDir = Dir()
            Loop
            For Each obj In colSub
                ' Each subfolder is searched with the same file-name pattern, e.g.
                ' "C:\Data\Sub\*.csv", to any depth; results come after the files of the current
                ' folder.
                substr = GetFileList(wkdir & obj & "\" & pat, SubDirSearch, Delim)
                If Len(substr) Then
                    ' The delimiter is only inserted between two non-empty parts, so empty
                    ' subfolders add nothing.
                    If Len(filenames) Then
                        filenames = filenames & Delim & substr
                    Else
                        filenames = substr
                    End If
                End If
            Next
        End If
        'Return all our filename strings
        GetFileList = filenames
    End Function    'GetFileList


    ' =====================================================================================
    '   GetFilesOrFolders - Get a delimited list of files or subfolders matching the given
    '       path and search string 
    ' =====================================================================================
    Public Shared Function GetFilesOrFolders(ByVal filepat As String, Optional ByVal Folders As Boolean = False, _
            Optional ByVal Delim As String = vbCrLf) As String

        'Returns filenames as a delimited list. Delim is VB constant like vbCrLf
        On Error GoTo errtrap

        Dim fname As String
        Dim substr As String
        Dim filenames As String
        Dim wkdir As String
        filenames = ""
        wkdir = GetPath(filepat)
        If Len(wkdir) Then wkdir &= "\"
        ' Unlike GetFileList, this returns bare names without folder paths and never recurses; in
        ' folder mode the file-name part of filepat is ignored, and every subfolder is listed.
        If Folders Then
            fname = Dir(wkdir, vbDirectory)
            Do While Len(fname)
                If Not (fname = "." Or fname = "..") Then
                    If (GetAttr(wkdir & fname) And vbDirectory) = vbDirectory Then
                        filenames = filenames & fname & Delim
                    End If
                End If
                fname = Dir()
            Loop
        Else
            fname = Dir(filepat, 0) 'Gets first matching filename
            Do While Len(fname)
                filenames = filenames & fname & Delim
                fname = Dir()           'get next matching filename
            Loop
        End If
        If Len(filenames) Then
            filenames = Left(filenames, Len(filenames) - Len(Delim))
        End If
        'Return all our filename strings
        Return filenames
' This label is reached only on error, because the success path returns above it, so any failure
' gives "".
errtrap:
        Return ""
    End Function    'GetFilesOrFolders


    ' =====================================================================================
    '   GetExtension - Return the extension part of a filepath, eg. 'CSV'. Path need not be
    '                   complete. Extension is returned WITHOUT the dot.
    ' =====================================================================================
    Public Shared Function GetExtension(ByVal path As String) As String
        ' GetExtension turns "report.CSV" into "CSV", and a path with no extension gives "".
        Return (System.IO.Path.GetExtension(path).TrimStart("."c))
    End Function 'GetExtension


    ' =====================================================================================
    '   GetPath - given a fully qualified filename, extract the path
    ' =====================================================================================
    Public Shared Function GetPath(ByVal path As String) As String
        Dim result As String          'path return
        Dim pos As Short
        ' Because = binds tighter than And, this is true only when the path has a "/" and no "\",
        ' which is the URL-style case.
        If InStr(path, "/") And InStr(path, "\") = 0 Then
            pos = Len(path)
            Do Until pos = 0
                If Mid(path, pos, 1) = "/" Then
                    result = Left(path, pos - 1)
                    pos = 0
                Else
                    pos = pos - 1
                End If
            Loop
        Else
            ' Any path containing a backslash goes to the framework, e.g. "C:\Data\x.csv" gives
            ' "C:\Data".
            result = (System.IO.Path.GetDirectoryName(path))
        End If
        Return result
    End Function     'GetPath


    ' =====================================================================================
    '   GetTagText - extract text between start and end xml tags
    ' =====================================================================================
    Public Shared Function GetTagText(ByVal txt As String, ByVal tag As String) As String
        Dim data As String = ""
        Dim tagpos As Integer, pos As Integer

        ' The start tag is found case-insensitively, by prefix and including any attributes, so
        ' "<" & tag also matches a longer element name that begins with tag.
        tagpos = InStr(1, UCase(txt), "<" & UCase(tag))        'Look for start tag
        If tagpos = 0 Then Return ""
        pos = InStr(tagpos, txt, ">")                         'Look for end of start tag
        ' If no ">" follows the start tag, InStr gives 0, which is below tagpos, and "" is
        ' returned.
        If pos < tagpos Then Return ""

        data = Mid(txt, pos + 1)
        ' The end tag is also found case-insensitively; if there is none, everything after the
        ' start tag is kept.
        tagpos = InStr(1, UCase(data), "</" & UCase(tag))     'Look for start of end tag
        If tagpos Then data = Left(data, tagpos - 1)          'Truncate text at start of end tag

        ' strip any leading/trailing CRLFs
        Do While Left(data, 2) = vbCrLf
            ' Only complete CR+LF pairs are removed from each end, so "<a>" & vbCrLf & "hi" &
            ' vbCrLf & "</a>" gives "hi", while lone LFs or spaces stay.
            data = Mid(data, 3)
        Loop
        Do While Right(data, 2) = vbCrLf
            data = Left(data, Len(data) - 2)
        Loop

        Return (data)
    End Function   'GetTagText


    ' =====================================================================================
    '   GetWinDir - Get the Windows directory path
    ' =====================================================================================
    Public Shared Function GetWinDir() As String
        Return (Environ("WinDir"))
    End Function   'GetWinDir


    ' =====================================================================================
    '   AddToCollection - Add the contents of one collection to another. If 'unique' is set
    '     then duplicate values in the target collection are prevented
    ' =====================================================================================
    Public Shared Sub AddToCollection(ByVal collect As Collection, ByVal AddToColl As Collection, _
            Optional ByVal unique As Boolean = False)
        Dim i As Short

        ' Items are appended to collect in the order they appear in AddToColl, and the source
        ' collection is not changed.
        For i = 1 To AddToColl.Count
            If unique Then
                ' Because collect grows as items are added, unique also drops repeats within
                ' AddToColl itself; items are compared by their string form through InCollection.
                If InCollection(collect, CType(AddToColl.Item(i), String)) = 0 Then collect.Add(AddToColl.Item(i))
            Else
                collect.Add(AddToColl.Item(i))
            End If
        Next i

    End Sub 'AddToCollection


    ' =====================================================================================
    '   InCollection - Return non-zero if a given value is in a collection.
    '      note that this function can be used to return all member elements that satisfy a
    '      condition by making repeated calls.
    ' =====================================================================================
    Public Shared Function InCollection(ByVal collect As Collection, ByVal SearchFor As String) As Short
        Dim ret As Short

        ' The search always starts at item 1, so the result is the 1-based index of the first
        ' match.
        For ret = 1 To collect.Count
            If SearchFor = collect.Item(ret) Then Exit For
        Next
        ' When no item matches, the loop ends with ret one past Count, which is turned into 0.
        If ret > collect.Count Then Return 0
        Return ret
    End Function    'InCollection


    ' =====================================================================================
    '   Locate - Find the position of a number in a delimited list
    ' =====================================================================================
    Public Shared Function Locate(ByVal SearchIn As String, ByVal SearchFor As String, ByVal Delim As String) As Short
        Dim pos As Integer

        ' A SearchFor that contains the delimiter can never be one whole element, so 0 is returned
        ' at once.
        If InStr(SearchFor, Delim) Then Return 0
        ' Wrapping both strings in delimiters means only whole elements match: "2" is not found
        ' inside "20".
        pos = InStr(Delim & SearchIn & Delim, Delim & SearchFor & Delim)
        If pos Then
            ' The element number is the number of delimiters before the match: Locate("10,20,30",
            ' "20", ",") finds ",20," at 4, and CountStr(",10", ",") gives 2.
            If pos > 1 Then pos = CountStr(Left(Delim & SearchIn, pos - 1), Delim)
        End If
        Return (pos)
    End Function    'Locate


    ' =====================================================================================
    '   FirstLetterUpper - Make only the first letter of each word in a string uppercase.
    ' =====================================================================================
    Public Shared Function FirstLetterUpper(ByVal txt As String) As String
        Dim i As Short
        Dim lgth As Short

        lgth = Len(txt)
        ' An empty input leaves the function without setting a result, so Nothing is returned
        ' rather than "".
        If lgth = 0 Then Exit Function
        ' The whole string is lowercased first, so "hELLO wORLD" becomes "Hello World"; letters
        ' inside words are never kept in upper case.
        Dim result As String = UCase(Left(txt, 1)) & LCase(Mid(txt, 2))
        ' Only a space starts a new word, and the loop stops before the last character because a
        ' trailing space has no letter after it.
        For i = 2 To lgth - 1
            'Go through string one char at a time, testing for start of the next word
            If Mid(result, i, 1) = " " Then result = Left(result, i) _
                & UCase(Mid(result, i + 1, 1)) & Mid(result, i + 2)
        Next i
        Return (result)
    End Function    'FirstLetterUpper


    ' =====================================================================================
    '   Message - Issue a message via the MsgBox default window
    ' =====================================================================================
    Public Shared Function Message(ByVal mess As String, Optional ByVal title As String = "")
        ' MsgBox shows a modal box with only an OK button and blocks until it is closed; the
        ' function sets no return value.
        MsgBox(mess, , title)
    End Function    'Message


    ' =====================================================================================
    '   PutFile - Given a file name and a text string, create a file containing that string.
    ' =====================================================================================
    Public Shared Sub PutFile(ByVal fname As String, ByVal txt As String)
        Try
            ' The second argument False makes the writer replace any existing file rather than
            ' append to it.
            Dim sw As StreamWriter = New StreamWriter(fname, False)
            sw.Write(txt)
            sw.Close()
        Catch ex As Exception
            ' Any write failure is raised as an ApplicationException that names the file, unlike
            ' AppendFile and GetFile, which hide their errors.
            Throw New ApplicationException("Unable to write file " + fname)
        End Try
    End Sub 'PutFile

End Class   'GenLib
