Imports System.Drawing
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
    Public HelpTitle As String
    Public HelpImage As Image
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

    ''' <summary>The export file's lines: its header, then one line per row.</summary>
    Public Function Lines(ByVal file As String) As String()
        Return IO.File.ReadAllLines(IO.Path.Combine(Export, file))
    End Function

    ''' <summary>The fields of the export file's line that holds the given value, by header name.</summary>
    Public Function Row(ByVal file As String, ByVal value As String) As Dictionary(Of String, String)
        Dim all As String() = Lines(file)
        Dim header As String() = all(0).Split("~"c)
        Dim fields As String() = all.Skip(1).Single(Function(l) l.Split("~"c).Contains(value)).Split("~"c)
        Dim result As New Dictionary(Of String, String)
        For i As Integer = header.Length - 1 To 0 Step -1
            result(header(i).Trim) = fields(i)
        Next
        Return result
    End Function

    Private ReadOnly seen As New HashSet(Of Form)

    Private Sub Answer(ByVal page As Form)
        Dim first As Boolean = seen.Add(page)
        If first Then Pages.Add(page.GetType.Name)
        Select Case page.GetType.Name
            Case "Assi1"
                CType(page, Assi1).AssistentNavigator1.btngo.PerformClick()
            Case "Assi2"
                Dim assi As Assi2 = page
                If first Then GoEnabledBeforePaths = assi.AssistentNavigator1.btngo.Enabled
                assi.tbxMasterschool.Text = Export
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
                Dim mapper As UniversalWL_Mapper = page
                Dim choices As DataGridViewComboBoxColumn = mapper.DataGridView1.Columns(1)
                If first Then DialogHeaders.Add(choices.HeaderText)
                If first AndAlso choices.HeaderText.EndsWith("(39)") Then
                    ' "?" first; the help is answered on a later tick.
                    mapper.BeginInvoke(New Action(AddressOf mapper.btnHilfe.PerformClick))
                    Return
                End If
                ' The entry whose short code is the S-Plan value, else the list's first entry.
                Dim list As DataTable = choices.DataSource
                For Each row As DataGridViewRow In mapper.DataGridView1.Rows
                    Dim same As DataRow() = list.Select("WL_KUERZEL = '" & CStr(row.Cells(0).Value) & "'")
                    row.Cells(1).Value = If(same.Length > 0, same(0), list.Rows(0))(choices.ValueMember)
                Next
                mapper.ButtonFertig.PerformClick()
            Case "HilfeWL_Profil"
                HelpTitle = page.Text
                HelpImage = CType(page, HilfeWL_Profil).PictureBox1.Image
                CType(page, HilfeWL_Profil).Button1.PerformClick()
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
