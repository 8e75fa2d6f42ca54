''' <summary>
''' Hosts a navigator control whose button event closes the form; Apt_is_Ready enables that button
''' and changes its label from "Start".
''' </summary>
Public Class Assi3

    Private Sub AssistentNavigator_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AssistentNavigator.Load
        AddHandler Me.AssistentNavigator.EveGetAClick, AddressOf getClickSub
    End Sub

    Private Sub Assi3_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        AssistentNavigator.btngo.Text = "Start"
    End Sub

    ''' <summary>
    ''' Public so outside code can call it; it replaces the label set in Assi3_Load.
    ''' </summary>
    Public Sub Apt_is_Ready()
        AssistentNavigator.btngo.Enabled = True
        AssistentNavigator.btngo.Text = "Starten"

    End Sub

    Private Sub getClickSub(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

End Class
