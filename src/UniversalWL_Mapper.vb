''' <summary>
''' Shows a dialog listing each non-empty Wert of the source table as a button cell beside a combo
''' box column bound to the result table, so the user picks a WL_SCHLUESSEL for each value. On load
''' it also prepares the help form frm, choosing its text, picture and the column header from the
''' wl_wt_werte_typ_id of the first result row. ButtonFertig copies each row that has a choice into
''' the public _dic_MapResult and closes the form, so callers read that dictionary after ShowDialog
''' returns.
''' </summary>
Public Class UniversalWL_Mapper
    Private _WL_Source As DataTable
    Private _WL_Result As DataTable
    Private _bezValueMember As String
    ''' <summary>
    ''' Filled only in ButtonFertig_Click; keys are source Wert values, values are the chosen
    ''' WL_SCHLUESSEL.
    ''' </summary>
    Public _dic_MapResult As New Dictionary(Of String, String)
    ''' <summary>
    ''' Help form created with this mapper, configured in the Load handler and shown modally by
    ''' btnHilfe.
    ''' </summary>
    Private frm As New HilfeWL_Profil

    Public Sub New(ByVal u_WL_Source As DataTable, ByVal u_WL_Result As DataTable, ByVal bezValueMember As String)

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
        _WL_Result = u_WL_Result
        _WL_Source = u_WL_Source
        _bezValueMember = bezValueMember
        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.


    End Sub

    Private Sub UniversalWL_Mapper_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The combo column is built at load time so it can bind to the result table passed to the
        ' constructor; its value is the key, its shown text the long name.
        Me.cbxWL_Profil = New System.Windows.Forms.DataGridViewComboBoxColumn
        Me.cbxWL_Profil.DataSource = _WL_Result
        Me.cbxWL_Profil.HeaderText = "Werteliste SVN"
        Me.cbxWL_Profil.DisplayMember = "WL_LANG_BEZEICHNUNG"
        Me.cbxWL_Profil.ValueMember = "WL_SCHLUESSEL"
        Me.cbxWL_Profil.AutoComplete = True
        Me.cbxWL_Profil.Name = "cbxWL_Profil"
        Me.cbxWL_Profil.Width = 400
        Me.cbxWL_Profil.MaxDropDownItems = 10
        Me.DataGridView1.Columns.AddRange(New DataGridViewColumn() {Me.cbxWL_Profil})


        For Each dataRow As DataRow In _WL_Source.Rows
            ' Rows with an empty Wert are left out, so they never become keys in _dic_MapResult.
            If dataRow("Wert") <> "" Then
                Dim MyNewRow As New DataGridViewRow
                MyNewRow.Cells.Add(New DataGridViewButtonCell())
                MyNewRow.Cells.Item(0).Value = dataRow("Wert")
                DataGridView1.Rows.Add(MyNewRow)
            End If

        Next

        Try
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(HilfeWL_Profil))

            ' Default picture, replaced only for value list type 39.
            frm.PictureBox1.BackgroundImage = My.Resources.MusterSPlan_Schueler


            ' If the result table has no rows or lacks this column, the lookup throws and the
            ' Catch applies the SVN_SD_Unterrichtsfach texts; a type id other than these five
            ' leaves the help texts unchanged and the header as Werteliste SVN.
            If (_WL_Result.Rows(0)("wl_wt_werte_typ_id").ToString) = "64" Then

                frm.RichTextBox1.Text = "Die Werteliste Profil(64) steht dem S-Planfeld gymn.Profil gegenüber."
                frm.Text = "Werteliste Profil(64)"
                Me.cbxWL_Profil.HeaderText = "Werteliste Profil(64)"

            ElseIf (_WL_Result.Rows(0)("wl_wt_werte_typ_id").ToString) = "33" Then

                frm.RichTextBox1.Text = "Die Werteliste Religionsunterricht(33) steht dem S-Planfeld Religions-Unterr.in gegenüber." & vbCrLf & "isl.,bapt.,meth.,neuapost.,Zeug.Jeh.,freik. ist als sonstige Religion zu klassifizieren."
                frm.Text = "Werteliste Religionsunterricht(33)"
                Me.cbxWL_Profil.HeaderText = "Werteliste Religionsunterricht(33)"
            ElseIf (_WL_Result.Rows(0)("wl_wt_werte_typ_id").ToString) = "39" Then

                frm.RichTextBox1.Text = "Die Werteliste Muttersprache(39) steht dem S-Planfeld Muttersprache gegenüber."
                frm.PictureBox1.BackgroundImage = My.Resources.MusterSPlan_Schueler_Stati
                frm.PictureBox1.Image = resources.GetObject("MusterSPlan Schueler Stati")

                frm.Text = "Werteliste Muttersprache(39)"
                Me.cbxWL_Profil.HeaderText = "Werteliste Muttersprache(39)"

            ElseIf (_WL_Result.Rows(0)("wl_wt_werte_typ_id").ToString) = "90" Then

                frm.RichTextBox1.Text = "Die Werteliste Fremdsprache(90) steht dem S-Planfeld Sprachen1-4 gegenüber."

                frm.Text = "Werteliste Fremdsprache(90)"
                Me.cbxWL_Profil.HeaderText = "Werteliste Fremdsprache(90)"

            ElseIf (_WL_Result.Rows(0)("wl_wt_werte_typ_id").ToString) = "26" Then

                frm.RichTextBox1.Text = "Die Werteliste Konfession(26) steht dem S-Planfeld Konfession gegenüber."
                frm.Text = "Werteliste Konfession(26)"
                Me.cbxWL_Profil.HeaderText = "Werteliste Konfession(26)"

            End If
        Catch ex As Exception
            frm.RichTextBox1.Text = "Die Werteliste SVN_SD_Unterrichtsfach steht dem S-Planfeld Sprachen1-4 gegenüber."
            frm.Text = "Werteliste SVN_SD_Unterrichtsfach"
            Me.cbxWL_Profil.HeaderText = "Werteliste SVN_SD_Unterrichtsfach"

        End Try



    End Sub

    Private Sub getClickSub(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Closes without filling _dic_MapResult, so the caller would get an empty map.
        Me.Close()


    End Sub
    Private Sub btnHilfe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHilfe.Click


        frm.ShowDialog()

    End Sub



    Private Sub ButtonFertig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonFertig.Click

        For Each row As DataGridViewRow In DataGridView1.Rows

            Try
                ' Cell 1 holds the combo selection; rows where nothing was chosen have Nothing
                ' there and are skipped.
                If row.Cells(1).Value <> Nothing Then

                    ' A Wert that appears twice makes Add throw; the empty Catch drops that row,
                    ' so the first row's choice is kept.
                    _dic_MapResult.Add(row.Cells(0).Value, row.Cells(1).Value)


                End If


            Catch ex As Exception

            End Try

        Next
        ' The form closes whether or not any row was mapped.
        Me.Close()


    End Sub


End Class
