''' <summary>
''' Splits an S-Plan place name such as "Neustadt - Hardt" into place and district.
''' </summary>
Public Class Tools

    ''' <summary>
    ''' Splits at the first hyphen, both parts trimmed; without a hyphen the district is "".
    ''' </summary>
    Public Shared Function getOrtsteil(ByVal ort As String) As String()
        Dim pos As Integer = ort.IndexOf("-")
        If pos < 0 Then Return New String() {ort.Trim, ""}
        Return New String() {ort.Substring(0, pos).Trim, ort.Substring(pos + 1).Trim}
    End Function
End Class
