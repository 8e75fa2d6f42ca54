''' <summary>
''' Option page whose navigator button is enabled only while the Stammdaten checkbox is checked;
''' clicking any of the five checkboxes re-evaluates this, and the navigator's click event closes
''' the form.
''' </summary>
Public Class Assi4

    Private Sub AssistentNavigator1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AssistentNavigator1.Load
        AddHandler Me.AssistentNavigator1.EveGetAClick, AddressOf getClickSub
        AssistentNavigator1.btngo.Text = "Weiter >"
        End Sub

    Private Sub Assi4_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        AssistentNavigator1.btngo.Enabled = False
        ' Runs the checkbox logic once so the button matches Stammdaten's initial state instead of
        ' staying disabled.
        clicker(sender, e)

        End Sub
    Private Sub getClickSub(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    Private Sub clicker(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxVertretung1.Click, cbxStammdaten.Click, CheckBoxOrtsnamenTrennen.Click, cbxArchiv.Click, cbxZeugnisse.Click
        ' Unchecking Stammdaten disables the button again.
        AssistentNavigator1.btngo.Enabled = cbxStammdaten.Checked
        End Sub

    Private Sub btnHilfe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHilfe.Click
        ' A new help dialog is shown modally each time and disposed after it closes.
        Dim hi As New Hilfe
        hi.ShowDialog()
        hi.Dispose()
    End Sub


End Class
