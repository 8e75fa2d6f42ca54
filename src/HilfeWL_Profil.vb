''' <summary>
''' Dialog form with a single action: clicking Button1 closes it. Its Load handler does nothing.
''' </summary>
Public Class HilfeWL_Profil

    Private Sub HilfeWL_Profil_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub


    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub
End Class
