''' <summary>
''' Holds the name, description and integer degree of one error entry; DarstinLBX yields only the
''' name, ToString gives "name / description", and zeigeDetails shows name and description in a
''' message box.
''' </summary>
Public Class FehlerSplanStrukt
	Public m_Fehlerbeschreibung, m_Fehlername As String
    Public m_FehlerGrad As Integer

    Public ReadOnly Property DarstinLBX() As String
        Get
            Return Me.m_Fehlername

        End Get
    End Property

    Public Overrides Function ToString() As String
		Return Me.m_Fehlername & " / " & Me.m_Fehlerbeschreibung

	End Function

	Public Sub zeigeDetails()
        MessageBox.Show(Me.m_Fehlername & " mit " & Me.m_Fehlerbeschreibung)

    End Sub
End Class
