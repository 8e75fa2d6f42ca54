Imports Microsoft.Win32

<Collection("export run")>
Public Class WizardTests
    Private ReadOnly run As ExportRun

    Public Sub New(ByVal run As ExportRun)
        Me.run = run
    End Sub

    <Fact>
    Public Sub PagesComeInOrderAndStepTwoNeedsThreeValidPaths()
        Assert.Equal({"Assi1", "Assi2", "Assi4", "Assi3"}, run.Pages.Take(4))
        Assert.False(run.GoEnabledBeforePaths)
        Assert.True(run.GoEnabledAfterPaths)
        Assert.Equal({"Der Export wurde abgeschlossen."}, run.Messages)
    End Sub

    <Fact>
    Public Sub PathsAreKeptForTheNextRun()
        Using key As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\SVPImporte")
            Assert.Equal(run.SPlan, key.GetValue("pathSPLAN"))
            Assert.Equal(run.Superbase, key.GetValue("pathSB30"))
        End Using
        Using assi As New Assi2
            assi.Show()
            Assert.Equal(run.SPlan, assi.tbxSplan.Text)
            Assert.Equal(run.Superbase, assi.tbxsb30.Text)
        End Using
    End Sub

    <Fact>
    Public Sub CancelEndsTheProgram()
        Ui.Messages.Clear()
        Dim form As New MasterForm
        form.Show()
        Ui.Drive(Sub() form.StartScan.PerformClick(),
                 Sub(page) CType(page, Assi1).AssistentNavigator1.btnCancel.PerformClick())
        Assert.Equal({"Die Anwendung wird beendet."}, Ui.Messages)
        Assert.True(form.IsDisposed)
    End Sub
End Class
