Imports System.Reflection

''' <summary>
''' Drives the program's modal dialogs as a user would: while an action runs, a timer on the test's
''' thread hands every newly shown top form to the test's answer, and message boxes are read and closed.
''' </summary>
Public Module Ui

    Public ReadOnly Messages As New List(Of String)

    Public Sub Drive(ByVal action As Action, ByVal answer As Func(Of Form, Boolean))
        Dim answered As New HashSet(Of Form)
        Using timer As New Timer With {.Interval = 50}
            AddHandler timer.Tick,
                Sub()
                    If Application.OpenForms.Count = 0 Then Return
                    Dim top As Form = Application.OpenForms(Application.OpenForms.Count - 1)
                    If Not top.Visible OrElse answered.Contains(top) Then Return
                    If top.GetType.Name = "MessageBoxForm" Then
                        Messages.Add(CStr(GetField(top, "msgbox_text")))
                        answered.Add(top)
                        top.Close()
                    ElseIf answer(top) Then
                        answered.Add(top)
                    End If
                End Sub
            timer.Start()
            action()
        End Using
    End Sub

    Public Function GetField(ByVal target As Object, ByVal name As String) As Object
        Return FindField(target.GetType, name).GetValue(target)
    End Function

    Public Function Invoke(ByVal target As Object, ByVal name As String, ByVal ParamArray args() As Object) As Object
        Return target.GetType.GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(target, args)
    End Function

    Private Function FindField(ByVal type As Type, ByVal name As String) As FieldInfo
        Dim field As FieldInfo = type.GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public)
        If field Is Nothing Then Return FindField(type.BaseType, name)
        Return field
    End Function
End Module
