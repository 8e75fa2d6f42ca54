Public Class Assi1

    Private Sub AssistentNavigator1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AssistentNavigator1.Load
        ' Each EveGetAClick from the navigator closes this page.
        AddHandler Me.AssistentNavigator1.EveGetAClick, AddressOf getClickSub
    End Sub

    Private Sub Assi1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Step 1 is the first page: there is nothing to go back to.
        AssistentNavigator1.btnback.Enabled = False
        AssistentNavigator1.btngo.Text = "Weiter >"
    End Sub

    Private Sub getClickSub(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

End Class
