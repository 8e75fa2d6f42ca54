Imports Microsoft.Win32

''' <summary>
''' The Collection attribute gives every test here the same ExportRun, passed in through the
''' constructor, so these tests check the results of one shared export run.
''' </summary>
<Collection("export run")>
Public Class WizardTests
    Private ReadOnly run As ExportRun

    Public Sub New(ByVal run As ExportRun)
        Me.run = run
    End Sub

    <Fact>
    Public Sub PagesComeInOrderAndStepTwoNeedsThreeValidPaths()
        ' Take(4) checks only the first four pages shown, so later pages do not affect this test.
        Assert.Equal({"Assi1", "Assi2", "Assi4", "Assi3"}, run.Pages.Take(4))
        Assert.False(run.GoEnabledBeforePaths)
        Assert.True(run.GoEnabledAfterPaths)
        Assert.Equal({"Der Export wurde abgeschlossen."}, run.Messages)
    End Sub

    <Fact>
    Public Sub PathsAreKeptForTheNextRun()
        ' The registry values must match the paths the run used, and a new Assi2 must show those
        ' same paths in its text boxes once it is shown.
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
        ' The messages are cleared first so that only the message from this cancel is compared.
        Ui.Messages.Clear()
        Dim form As New MasterForm
        form.Show()
        Ui.Drive(Sub() form.StartScan.PerformClick(),
                 Sub(page) CType(page, Assi1).AssistentNavigator1.btnCancel.PerformClick())
        Assert.Equal({"Die Anwendung wird beendet."}, Ui.Messages)
        Assert.True(form.IsDisposed)
    End Sub

    <Fact>
    Public Sub WeiterFollowsEachPathAsItIsEdited()
        Using assi As New Assi2
            assi.Show()
            ' Apt_is_Ready is called once, after the school path is set. Later edits to the text
            ' boxes change the Go button with no further call to it.
            assi.tbxMasterschool.Text = run.Export
            assi.Apt_is_Ready()
            Assert.True(assi.AssistentNavigator1.btngo.Enabled)
            ' A subfolder "d" of the valid SPlan path turns Go off, and putting the valid path
            ' back turns it on again.
            assi.tbxSplan.Text = IO.Path.Combine(run.SPlan, "d")
            Assert.False(assi.AssistentNavigator1.btngo.Enabled)
            assi.tbxSplan.Text = run.SPlan
            Assert.True(assi.AssistentNavigator1.btngo.Enabled)
            assi.tbxsb30.Text = IO.Path.Combine(run.Export, "SB30.EXE")
            Assert.False(assi.AssistentNavigator1.btngo.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub StepThreeKeepsEveryChoiceWhenComingBack()
        ' showVersion is called again and again until m_Stop is set, and the lambda below handles
        ' each page that appears.
        Dim steuerung As New SteuerungAssistent(New DataSet)
        Dim seen As New HashSet(Of Form)
        Dim kept As New List(Of Boolean)
        Ui.Drive(Sub()
                     Do Until steuerung.m_Stop
                         steuerung.showVersion()
                     Loop
                 End Sub,
                 Sub(page)
                     ' Each form instance is handled only once, so the Else branch further down
                     ' runs only when a second, separate Assi4 instance appears.
                     If Not seen.Add(page) Then Return
                     Select Case page.GetType.Name
                         Case "Assi1"
                             CType(page, Assi1).AssistentNavigator1.btngo.PerformClick()
                         Case "Assi2"
                             Dim assi As Assi2 = page
                             assi.tbxMasterschool.Text = run.Export
                             assi.Apt_is_Ready()
                             assi.AssistentNavigator1.btngo.PerformClick()
                         Case "Assi4"
                             Dim assi As Assi4 = page
                             If kept.Count = 0 Then
                                 assi.cbxZeugnisse.Checked = True
                                 assi.cbxArchiv.Checked = True
                                 Ui.Click(assi.cbxStammdaten)
                                 kept.Add(assi.AssistentNavigator1.btngo.Enabled)
                                 assi.AssistentNavigator1.btngo.PerformClick()
                             Else
                                 kept.AddRange({assi.cbxZeugnisse.Checked, assi.cbxArchiv.Checked})
                                 assi.AssistentNavigator1.btnCancel.PerformClick()
                             End If
                         Case "Assi3"
                             ' Going back from Assi3 leads to the second Assi4 visit.
                             CType(page, Assi3).AssistentNavigator.btnback.PerformClick()
                     End Select
                 End Sub)
        ' The three values are Go enabled after the first choices, then the two checkboxes still
        ' ticked when the page comes back.
        Assert.Equal({True, True, True}, kept)
    End Sub
End Class
