Imports System.Reflection

''' <summary>
''' Drives the program's modal dialogs as a user would: while an action runs, a timer on the test's
''' thread hands the topmost visible form to the test's answer until it closes; message boxes are read
''' once and closed.
''' </summary>
Public Module Ui

    Public ReadOnly Messages As New List(Of String)

    Public Sub Drive(ByVal action As Action, ByVal answer As Action(Of Form))
        Dim read As New HashSet(Of Form)
        Using timer As New Timer With {.Interval = 50}
            AddHandler timer.Tick,
                Sub()
                    If Application.OpenForms.Count = 0 Then Return
                    Dim top As Form = Application.OpenForms(Application.OpenForms.Count - 1)
                    If Not top.Visible Then Return
                    If top.GetType.Name = "MessageBoxForm" Then
                        If read.Add(top) Then Messages.Add(CStr(GetField(top, "msgbox_text")))
                        top.Close()
                    Else
                        answer(top)
                    End If
                End Sub
            timer.Start()
            action()
        End Using
    End Sub

    ''' <summary>Clicks a control as the mouse does, raising its Click event (a check box also toggles).</summary>
    Public Sub Click(ByVal control As Control)
        Invoke(control, "OnClick", EventArgs.Empty)
    End Sub

    ''' <summary>A path inside the repository, found upwards from the test's output folder.</summary>
    Public Function RepoPath(ByVal relative As String) As String
        Dim folder As String = AppDomain.CurrentDomain.BaseDirectory
        Do Until IO.Directory.Exists(IO.Path.Combine(folder, "stubs"))
            folder = IO.Path.GetDirectoryName(folder.TrimEnd(IO.Path.DirectorySeparatorChar))
        Loop
        Return IO.Path.Combine(folder, relative)
    End Function

    Public Function GetField(ByVal target As Object, ByVal name As String) As Object
        Return FindField(target, name).GetValue(target)
    End Function

    Public Sub SetField(ByVal target As Object, ByVal name As String, ByVal value As Object)
        FindField(target, name).SetValue(target, value)
    End Sub

    Private Function FindField(ByVal target As Object, ByVal name As String) As FieldInfo
        Dim type As Type = target.GetType
        Dim field As FieldInfo = type.GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public)
        Do While field Is Nothing
            type = type.BaseType
            field = type.GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public)
        Loop
        Return field
    End Function

    Public Function Invoke(ByVal target As Object, ByVal name As String, ByVal ParamArray args() As Object) As Object
        Dim type As Type = target.GetType
        Dim method As MethodInfo = type.GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.DeclaredOnly)
        Do While method Is Nothing
            type = type.BaseType
            method = type.GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.DeclaredOnly)
        Loop
        Return method.Invoke(target, args)
    End Function
End Module
