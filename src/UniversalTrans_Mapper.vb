' Shows each non-empty Wert of the source table in a grid, split into two editable parts by
' Tools.getOrtsteil. On ButtonFertig it collects the edits into _dic_MapResult, keyed by the
' original value.
Imports System.Data.SqlClient
Public Class UniversalTrans_Mapper


    Private _WL_Source As DataTable

    Private _bezValueMember As String

    Public _dic_MapResult As New Dictionary(Of String, String())

    Dim frm As New HilfeWL_Profil

    Public Sub New(ByVal u_WL_Source As DataTable, ByVal bezValueMember As String)

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Me._WL_Source = u_WL_Source

        Me._bezValueMember = bezValueMember

    End Sub

    Private Sub UniversalTrans_Mapper_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Wohnort.Width = 200
        Ortsteil.Width = 200

        ' Column 0 holds the original value as a button cell. Columns 1 and 2 take the first two
        ' entries of the array from Tools.getOrtsteil.
        For Each row As DataRow In _WL_Source.Rows

            If row("Wert") <> "" Then
                Dim drv As New DataGridViewRow
                drv.Cells.Add(New DataGridViewButtonCell)
                drv.Cells(0).Value = row("Wert")
                Dim result() As String = Tools.getOrtsteil(row("Wert"))
                drv.Cells.Add(New DataGridViewTextBoxCell)
                drv.Cells.Add(New DataGridViewTextBoxCell)

                drv.Cells(1).Value = result(0)
                drv.Cells(2).Value = result(1)


                Me.DataGridView1.Rows.Add(drv)
            End If


        Next



    End Sub

    Private Sub getClickSub(ByVal sender As Object, ByVal e As System.EventArgs)

        Me.Close()

    End Sub

    Private Sub ButtonFertig_Click(sender As System.Object, e As System.EventArgs) Handles ButtonFertig.Click

        For Each dr As DataGridViewRow In DataGridView1.Rows

            Try

                ' Rows whose column 1 has no value add no mapping.
                If dr.Cells(1).Value <> Nothing Then
                    Dim val(1) As String
                    val(0) = dr.Cells(1).Value
                    val(1) = dr.Cells(2).Value

                    ' Add throws on a repeated key and the empty Catch skips that row, so with two
                    ' rows of the same value the first mapping is kept.
                    _dic_MapResult.Add(dr.Cells(0).Value, val)
                End If
            Catch ex As Exception

            End Try


        Next
        Me.Close()
    End Sub
End Class
