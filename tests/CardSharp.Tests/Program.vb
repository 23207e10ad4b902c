' Helpers that drive the program as a user does: MainForm started as modMain starts it, its menus
' clicked and its handlers called through reflection, since they are not public.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Module Program

    Public ReadOnly AppFolder As String = Application.StartupPath

    ''' <summary>
    ''' Writes Prefs.xml (or removes it when prefs is empty), then starts MainForm as modMain does.
    ''' </summary>
    Function StartMainForm(Optional ByVal prefs As String = "") As MainForm
        Dim prefsFile As String = IO.Path.Combine(AppFolder, "Prefs.xml")
        If prefs = "" Then
            IO.File.Delete(prefsFile)
        Else
            IO.File.WriteAllText(prefsFile, "<Preferences>" & prefs & "</Preferences>")
        End If
        Dim frm As New MainForm
        frm.Show()
        Application.DoEvents()
        Return frm
    End Function

    Function Member(ByVal obj As Object, ByVal name As String) As Object
        Dim flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic
        Dim prop As PropertyInfo = obj.GetType.GetProperty(name, flags)
        If prop IsNot Nothing Then Return prop.GetValue(obj, Nothing)
        Return obj.GetType.GetField(name, flags).GetValue(obj)
    End Function

    Function CallPrivate(ByVal obj As Object, ByVal name As String, ByVal ParamArray args() As Object) As Object
        Return obj.GetType.GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(obj, args)
    End Function

    Function Engine(ByVal frm As MainForm) As CardEngine
        Return CType(Member(frm, "CE"), CardEngine)
    End Function

    Sub ClickMenu(ByVal frm As MainForm, ByVal name As String)
        CType(Member(frm, name), MenuItem).PerformClick()
        Application.DoEvents()
    End Sub

    Sub ClickTable(ByVal frm As MainForm)
        CallPrivate(frm, "Table_Click", frm, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Closes every message box that opens while action runs, and gives their texts.
    ''' </summary>
    Function AnswerMessageBoxes(ByVal action As Action) As List(Of String)
        Dim texts As New List(Of String)
        Dim t As New Timer
        t.Interval = 50
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms
                                   If f.GetType.Name.Contains("MessageBox") Then
                                       For Each c As Control In f.Controls
                                           If c.Text.Length Then texts.Add(c.Text)
                                       Next
                                       f.Close()
                                       Exit For
                                   End If
                               Next
                           End Sub
        t.Start()
        Try
            action()
        Finally
            t.Stop()
        End Try
        Return texts
    End Function
End Module
