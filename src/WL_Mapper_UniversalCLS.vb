''' <summary>
''' Keeps, per value list number, the mappings the user builds in two modal dialogs and answers
''' lookups against them. StartWlMapping and StartTranslationMapping each open their dialog only
''' when the source table has rows, then store the dialog's _dic_MapResult under WL_Nr. The Get
''' functions return the stored target for a source value or an empty result, and the Check
''' functions tell whether a list number has been stored, so callers run a Start function before
''' looking values up.
''' </summary>
Public Class WL_Mapper_UniversalCLS
    Private _WL_Source As DataTable
    Private _WL_Result As DataTable
    Private _dic_MapResultWL As New Dictionary(Of Integer, Dictionary(Of String, String))
    Private _dic_MapResultTranslation As New Dictionary(Of Integer, Dictionary(Of String, String()))


    Public Function StartTranslationMapping(ByVal u_WL_Source As DataTable, ByVal WL_Nr As Integer, ByVal bezValueItem As String) As Boolean

        ' Fügen Sie den erforderlichen Code zur Initialisierung hinzu
        _WL_Source = u_WL_Source

        Try
            If _WL_Source.Rows.Count > 0 Then


                Dim _frmTRANSMapper As New UniversalTrans_Mapper(_WL_Source, bezValueItem)
                _frmTRANSMapper.Text = "S-Plan Bezeichner der Werteliste zuordnen"
                _frmTRANSMapper.ShowDialog()
                _frmTRANSMapper.Dispose()
                ' A second call with the same WL_Nr makes Add throw, which the Catch turns into
                ' False; the earlier mapping stays.
                _dic_MapResultTranslation.Add(WL_Nr, _frmTRANSMapper._dic_MapResult)

            End If
        Catch ex As Exception

            Return False
        End Try
        
        
        ' An empty source table also returns True but stores nothing, so
        ' CheckTranslationInitialised stays False for that number.
        Return True
    End Function
    Public Function StartWlMapping(ByVal u_WL_Source As DataTable, ByVal u_WL_Result As DataTable, ByVal WL_Nr As Integer, ByVal bezValueItem As String) As Boolean
        _WL_Result = u_WL_Result
        ' Fügen Sie den erforderlichen Code zur Initialisierung hinzu
        _WL_Source = u_WL_Source


        ' Fügen Sie den erforderlichen Code zur Initialisierung hinzu
        Try
            If _WL_Source.Rows.Count > 0 Then


                Dim _frmWL_Mapper As New UniversalWL_Mapper(_WL_Source, _WL_Result, bezValueItem)
                _frmWL_Mapper.Text = "S-Plan Bezeichner der Werteliste zuordnen"
                _frmWL_Mapper.ShowDialog()
                _frmWL_Mapper.Dispose()
                ' Same rule as for translations: a repeated WL_Nr fails with False and keeps the
                ' first map.
                _dic_MapResultWL.Add(WL_Nr, _frmWL_Mapper._dic_MapResult)
            End If
        Catch ex As Exception

            Return False
        End Try


        
        Return True

    End Function

    Public Function GetMappendValueForWL(ByVal SourceValue As String, ByVal WL_Nr As Integer) As String
        If SourceValue <> "" Then
            If _dic_MapResultWL.ContainsKey(WL_Nr) = True Then
                Dim dic_item As Dictionary(Of String, String) = _dic_MapResultWL(WL_Nr)

                If dic_item.ContainsKey(SourceValue) = True Then
                    Return dic_item(SourceValue)
                End If
            End If
        Else
            ' The message appears only for an empty SourceValue; an unknown WL_Nr or an unmapped
            ' value returns an empty string without notice.
            MessageBox.Show("Keine Werteliste initialisiert.WL_Mapper_UniversalCLS")
        End If

        Return ""
    End Function
    Public Function GetMappendValueForTranslation(ByVal SourceValue As String, ByVal WL_Nr As Integer) As String()
        ' Default result is a two-element array of empty strings, returned when nothing matches.
        Dim newString(1) As String
        newString(0) = ""
        newString(1) = ""
        If SourceValue <> "" Then
            If _dic_MapResultTranslation.ContainsKey(WL_Nr) = True Then
                Dim dic_item As Dictionary(Of String, String()) = _dic_MapResultTranslation(WL_Nr)

                If dic_item.ContainsKey(SourceValue) = True Then
                    Return dic_item(SourceValue)
                End If
            End If
        Else
            MessageBox.Show("Keine Werteliste initialisiert.WL_Mapper_UniversalCLS")
        End If

        Return newString
    End Function
    Public Function CheckWLInitialised(ByVal WL_Nr As Integer) As Boolean
        If _dic_MapResultWL.ContainsKey(WL_Nr) = True Then
            Return True

        Else
            Return False
        End If
    End Function

    Public Function CheckTranslationInitialised(ByVal WL_Nr As Integer) As Boolean
        If _dic_MapResultTranslation.ContainsKey(WL_Nr) = True Then
            Return True

        Else
            Return False
        End If
    End Function
End Class
