Option Strict Off
Option Explicit On

Imports System.Security.Cryptography
Imports System.IO
Imports Microsoft.Win32
Imports system.text.RegularExpressions
Imports system.net

Public Class Licencing

    Dim domain As String
    Dim des As DESCryptoServiceProvider

    Public Sub New()

        domain = "http://www.dkmsoftware.com/"

        ' Initialize the crypto library for Decryption purposes

        Dim key As String
        des = New DESCryptoServiceProvider

        key = "CHANGEME"
        ' Pad key
        While key.Length < 8 : key = key & " " : End While
        des.Key = System.Text.Encoding.UTF8.GetBytes(key)

        Dim iV As String = "desktop"
        If Not iV Is Nothing Then
            If iV.Length > 8 Then
                iV = iV.Substring(0, 8)
            End If
            ' Pad iV
            While iV.Length < 8 : iV = iV & " " : End While
            des.IV = System.Text.Encoding.UTF8.GetBytes(iV)
        End If
    End Sub

    Public Function GetLoadDate(ByVal prodName As String, ByVal id As String) As Date

        ' Get date of first load from registry or file system

        Dim datestr As String = ""
        Dim rkey As RegistryKey
        Dim regdate As Date
        Try

            ' Try to get date from CurrentUser registry
            rkey = Registry.CurrentUser.OpenSubKey("Software\GALDEVIO Software\" & prodName, False)
            If Not rkey Is Nothing Then datestr = Decrypt(rkey.GetValue("date"))

            If datestr.Length Then
                ' Convert datestr to a date
                Dim firstloaddate As Date
                firstloaddate = New Date(CShort(datestr.Substring(0, 4)), CShort(datestr.Substring(4, 2)), CShort(datestr.Substring(6, 2)))
                Return firstloaddate
            End If


            ' Try to get from LocalMachine registry (must be admin)
            rkey = Registry.LocalMachine.OpenSubKey("Software\Debug", False)
            If Not rkey Is Nothing Then
                datestr = rkey.GetValue(id)
                If datestr Is Nothing Then datestr = ""
            End If


            If datestr = "" Then
                ' Get date from file system

                Dim datefilename As String
                datefilename = System.Windows.Forms.Application.LocalUserAppDataPath.ToLower
                ' Get the parent directory name
                Dim ptr As Short
                ptr = CShort(datefilename.LastIndexOf("\"))
                If ptr > 0 Then
                    ' Open the file
                    datefilename = datefilename.Substring(0, ptr + 1) & id & ".dat"
                    If IO.File.Exists(datefilename) Then
                        Dim dfile As New IO.StreamReader(datefilename)
                        datestr = Decrypt(dfile.ReadToEnd)
                        dfile.Close()
                    End If
                End If


            End If

            If datestr = "" Then
                ' Invalid date, so indicate a new instance
                Return New Date
            Else
                regdate = New Date(CShort(datestr.Substring(0, 4)), CShort(datestr.Substring(4, 2)), CShort(datestr.Substring(6, 2)))
                ' Save the date to the registry and file in case it was not set
                WriteLoadDate(prodName, id, regdate)

                Return regdate
            End If


        Catch exp As Exception
            Return New Date
        End Try
    End Function

    Public Sub WriteLoadDate(ByVal prodName As String, ByVal id As String, ByVal dte As Date)
        ' Save date in encrypted form to validate
        ' Save in registry and file

        Dim datestr As String
        datestr = dte.ToString("yyyyMMdd")

        ' Encrypt the load date
        Dim lastdate As String
        lastdate = Encrypt(datestr)

        ' CurrentUser first
        Dim rkey As RegistryKey
        ' Try to open the product subkey for write
        rkey = Registry.CurrentUser.OpenSubKey("Software\GALDEVIO Software\" & prodName, True)
        If rkey Is Nothing Then
            ' Key does not exist - so try to create it
            rkey = Registry.CurrentUser.OpenSubKey("Software", True) ' Open software key

            Dim newkey As RegistryKey
            newkey = rkey.CreateSubKey("GALDEVIO Software\" & prodName)

            ' Try a second time to get the product subkey
            rkey = Registry.CurrentUser.OpenSubKey("Software\GALDEVIO Software\" & prodName, True)
            If rkey Is Nothing Then
                Exit Sub ' Should never happen
            End If
        End If
        rkey.SetValue("date", lastdate)
        rkey.Close()

        ' Now LocalMachine
        rkey = Registry.LocalMachine.OpenSubKey("Software\Debug", True)
        If rkey Is Nothing Then
            rkey = Registry.LocalMachine.OpenSubKey("Software", True)
            Dim ikey As RegistryKey
            ikey = rkey.CreateSubKey("Debug")
            rkey = Registry.LocalMachine.OpenSubKey("Software\Debug", True)
        End If
        rkey.SetValue(id, datestr)
        rkey.Close()

        ' Get the parent directory name
        Dim datefilename As String
        datefilename = System.Windows.Forms.Application.LocalUserAppDataPath.ToLower
        Dim ptr As Short
        ptr = CShort(datefilename.LastIndexOf("\"))
        If ptr < 0 Then Exit Sub ' don't write to file if no path name

        ' Open the file, delete if it already exists
        datefilename = datefilename.Substring(0, ptr + 1) & id & ".dat"
        If IO.File.Exists(datefilename) Then IO.File.Delete(datefilename)
        Dim dfile As New IO.StreamWriter(datefilename, False)
        dfile.Write(lastdate)
        dfile.Close()
        Dim fInfo As New FileInfo(datefilename)
        fInfo.Attributes = fInfo.Attributes Or FileAttributes.Hidden
    End Sub

    Public Sub DeleteLoadDate(ByVal prodName As String, ByVal id As String)
        ' Delete the date obtained from registry and user's local file
        Dim rkey As RegistryKey
        rkey = Registry.CurrentUser.OpenSubKey("Software\GALDEVIO Software\" & prodName, True)
        If Not rkey Is Nothing Then
            rkey.DeleteValue("date")
            rkey.Close()
        End If

        rkey = Registry.LocalMachine.OpenSubKey("Software\Debug", True)
        If Not rkey Is Nothing Then
            rkey.DeleteValue(id)
            rkey.Close()
        End If

        ' Get the parent directory name
        Dim datefilename As String
        datefilename = System.Windows.Forms.Application.LocalUserAppDataPath.ToLower
        Dim ptr As Short
        ptr = CShort(datefilename.LastIndexOf("\"))
        If ptr < 0 Then Exit Sub

        datefilename = datefilename.Substring(0, ptr + 1) & id & ".dat"
        If IO.File.Exists(datefilename) Then IO.File.Delete(datefilename)
    End Sub

    Public Function GetLicenceKey(ByVal prodName As String) As String
        ' Return licence key. Licence key must be not empty and match the
        ' registered pattern of number and email address.

        Dim lickey As Object
        Dim regkey As RegistryKey
        Dim keyval As String

        ' Check CurrentUser
        regkey = Registry.CurrentUser.OpenSubKey("Software\GALDEVIO Software\" & prodName, True)
        If regkey Is Nothing Then Return "" ' no registry entry for this product
        lickey = regkey.GetValue("lic")
        If lickey Is Nothing Then Return "" ' no registry entry for this product
        keyval = Decrypt(CStr(lickey))
        If Not Regex.IsMatch(keyval, "[0-9]*\|.*@.*") Then Return "error" 'invalid pattern

        Dim lu As String = Decrypt(CStr(regkey.GetValue("usr")))
        If lu <> My.Computer.Name Then
            ' This is a different user than who registered the product

            ' Perform a server-side check to make sure this person registered it.
            If Not UserInDatabase(keyval, prodName) Then Return "error"

            regkey.SetValue("usr", Encrypt(My.Computer.Name))
        End If
        regkey.Close()
        Return keyval
    End Function

    Public Sub WriteLicenceKey(ByVal prodName As String, ByVal code As String)
        ' Save license key in CurrentUser
        ' Encrypt the license key
        Dim lickey As String = Encrypt(code)

        ' Open the existing key. If the key does not exist, create it.
        Dim IMROkey As RegistryKey
        IMROkey = Registry.CurrentUser.OpenSubKey("Software\GALDEVIO Software\" & prodName, True)
        If IMROkey Is Nothing Then
            ' Key does not exist - so try to create it
            IMROkey = Registry.CurrentUser.OpenSubKey("Software", True) ' Open software key

            Dim newkey As RegistryKey = IMROkey.CreateSubKey("GALDEVIO Software\" & prodName)

            ' Try a second time to get the product subkey
            IMROkey = Registry.CurrentUser.OpenSubKey("Software\GALDEVIO Software\" & prodName, True)
            If IMROkey Is Nothing Then
                Exit Sub ' Should never happen
            End If
        End If

        ' Write the user and licensekey value and close the subkey
        IMROkey.SetValue("lic", lickey)
        IMROkey.SetValue("usr", Encrypt(My.Computer.Name))
        IMROkey.Close()
    End Sub

    Private Function Encrypt(ByVal strCrypt As String) As String
        Dim dts() As Byte, jtf() As Byte
        Dim cryptStream As CryptoStream
        Try
            dts = System.Text.Encoding.UTF8.GetBytes(strCrypt)

            Dim mStr As New MemoryStream()
            cryptStream = New CryptoStream(mStr, des.CreateEncryptor(), CryptoStreamMode.Write)
            cryptStream.Write(dts, 0, dts.Length)
            cryptStream.FlushFinalBlock()

            jtf = mStr.ToArray()

            mStr.Close()
            mStr = Nothing

            cryptStream.Close()
            cryptStream = Nothing

            Return Convert.ToBase64String(jtf)
        Catch ex As Exception
            Return ""
        End Try
    End Function

    Private Function Decrypt(ByVal strCrypt As String) As String

        Dim dts() As Byte, jtf() As Byte
        Dim cryptStream As CryptoStream

        Try
            jtf = Convert.FromBase64String(strCrypt)

            Dim mStr As New MemoryStream()

            cryptStream = New CryptoStream(mStr, des.CreateDecryptor(), CryptoStreamMode.Write)

            cryptStream.Write(jtf, 0, jtf.Length)
            cryptStream.FlushFinalBlock()

            dts = mStr.ToArray()

            mStr.Close()
            mStr = Nothing

            cryptStream.Close()
            cryptStream = Nothing

            Return System.Text.Encoding.UTF8.GetString(dts)
        Catch ex As Exception
            Return ""
        End Try
    End Function

    Private Function UserInDatabase(ByVal licKey As String, ByVal prodName As String) As Boolean
        ' Send the productname and user email address to the web site using a POST command
        ' and check for validity.

        Dim email As String
        Dim pipe As Short = CShort(licKey.IndexOf("|"))
        email = licKey.Substring(pipe + 1) ' email is everything after pipe

        Dim p As String
        p = prodName
        Dim prods() As String = p.Split(New Char() {" "c})

        ' Send data to check against database
        Try
            Dim checkRequest As HttpWebRequest = CType(Net.HttpWebRequest.Create(domain & "CheckOrderExists.aspx"), HttpWebRequest)

            ' Use just the last part of the product name.
            Dim postData As String = "product=" & prods(1) & "&email=" & email
            checkRequest.Method = "POST"
            checkRequest.ContentType = "application/x-www-form-urlencoded"
            checkRequest.ContentLength = postData.Length

            Dim checkRequestStream As New IO.StreamWriter(checkRequest.GetRequestStream)
            checkRequestStream.Write(postData)
            checkRequestStream.Close()

            Dim checkResponse As HttpWebResponse = CType(checkRequest.GetResponse(), HttpWebResponse)
            Dim checkStream As New IO.StreamReader(checkResponse.GetResponseStream())
            Dim s As String = checkStream.ReadToEnd()
            checkStream.Close()
            checkResponse.Close()
            If s.ToLower.StartsWith("error") Then Return False

            Return True
        Catch ex As Exception
            ' Assume an error means no site is available.
            Return True
        End Try
    End Function
End Class
