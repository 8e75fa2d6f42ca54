''' <summary>
''' Relays clicks on the back, go and cancel buttons through one EveGetAClick event, passing the
''' clicked button as sender so a handler can tell them apart.
''' </summary>
Public Class AssistentNavigator

    ''' <summary>
    ''' Matches the click-handler signature, so sender and e pass through unchanged.
    ''' </summary>
    Public Delegate Sub getAClickHandle(ByVal sender As Object, ByVal e As System.EventArgs)

    Public Event EveGetAClick As getAClickHandle

    Private Sub btnback_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnback.Click
        RaiseEvent EveGetAClick(sender, e)
    End Sub

    Private Sub btngo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btngo.Click
        RaiseEvent EveGetAClick(sender, e)
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        RaiseEvent EveGetAClick(sender, e)
    End Sub
End Class
