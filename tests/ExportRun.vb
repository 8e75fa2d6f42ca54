Imports Microsoft.Win32

''' <summary>
''' One run of the program as a user runs it: "Export starten", the four wizard pages filled in with
''' the sample S-Plan folder, Superbase's stand-in and a new export folder, every option ticked, then
''' the table check and the export, with each value-list dialog answered by its first entry.
''' </summary>
Public Class ExportRun
    Public ReadOnly SPlan As String = Ui.RepoPath("stubs/splan")
    Public ReadOnly Superbase As String = Ui.RepoPath("stubs/SB30.EXE")
    Public ReadOnly Export As String = IO.Path.Combine(IO.Path.GetTempPath, "rendavex-" & Guid.NewGuid.ToString("N"))
    Public ReadOnly Pages As New List(Of String)
    Public ReadOnly DialogHeaders As New List(Of String)
    Public ReadOnly Messages As New List(Of String)
    Public GoEnabledBeforePaths, GoEnabledAfterPaths As Boolean
    Public Info, Checks As New List(Of Object)

    Public Sub New()
        ' The key as the installation leaves it, with no paths kept yet.
        Registry.CurrentUser.DeleteSubKeyTree("Software\SVPImporte", False)
        Registry.CurrentUser.CreateSubKey("Software\SVPImporte").Close()
        Ui.Messages.Clear()
        Dim form As New MasterForm
        AddHandler form.FormClosing,
            Sub()
                Info.AddRange(form.lbxInfo.Items.Cast(Of Object))
                Checks.AddRange(form.lbxFehlerSplanStrukt.Items.Cast(Of Object))
            End Sub
        form.Show()
        Ui.Drive(Sub() form.StartScan.PerformClick(), AddressOf Answer)
        Messages.AddRange(Ui.Messages)
    End Sub

    Private lastPage As Form

    Private Sub Answer(ByVal page As Form)
        Dim first As Boolean = page IsNot lastPage
        lastPage = page
        If first Then Pages.Add(page.GetType.Name)
        Select Case page.GetType.Name
            Case "Assi1"
                CType(page, Assi1).AssistentNavigator1.btngo.PerformClick()
            Case "Assi2"
                Dim assi As Assi2 = page
                If first Then GoEnabledBeforePaths = assi.AssistentNavigator1.btngo.Enabled
                assi.TextBox1.Text = Export
                assi.tbxSplan.Text = SPlan
                assi.tbxsb30.Text = Superbase
                GoEnabledAfterPaths = assi.AssistentNavigator1.btngo.Enabled
                assi.AssistentNavigator1.btngo.PerformClick()
            Case "Assi4"
                Dim assi As Assi4 = page
                For Each box As CheckBox In {assi.cbxStammdaten, assi.cbxLehrer, assi.cbxAbteilungen, assi.CheckBoxOrtsnamenTrennen}
                    If Not box.Checked Then Ui.Click(box)
                Next
                assi.AssistentNavigator1.btngo.PerformClick()
            Case "Assi3"
                CType(page, Assi3).AssistentNavigator.btngo.PerformClick()
            Case "UniversalWL_Mapper"
                Dim grid As DataGridView = CType(page, UniversalWL_Mapper).DataGridView1
                If first Then DialogHeaders.Add(grid.Columns(1).HeaderText)
                Dim choices As DataGridViewComboBoxColumn = grid.Columns(1)
                For Each row As DataGridViewRow In grid.Rows
                    row.Cells(1).Value = CType(choices.DataSource, DataTable).Rows(0)(choices.ValueMember)
                Next
                CType(page, UniversalWL_Mapper).ButtonFertig.PerformClick()
            Case "UniversalTrans_Mapper"
                If first Then DialogHeaders.Add(page.Text)
                CType(page, UniversalTrans_Mapper).ButtonFertig.PerformClick()
        End Select
    End Sub
End Class

<CollectionDefinition("export run")>
Public Class ExportRunCollection
    Implements ICollectionFixture(Of ExportRun)
End Class
