' Stand-in for the outside library JMJ.sbfreader, which reads S-Plan's Superbase tables (*.SBF).
' This replacement reads a table kept in the file as the XML that
' DataTable.WriteXml(..., XmlWriteMode.WriteSchema) writes: typed columns, and the table's own name.
Imports System.Data
Imports System.IO

Namespace JMJ.sbfreader

    Public Class SbfReader

        ''' <summary>What the reader is doing right now; the program shows it while a table is read.</summary>
        Public Shared StatusMeldung As String = ""

        ''' <summary>
        ''' Reads the table stored in the file. User, password, the Superbase program and the flag are
        ''' what the real reader needs to open a Superbase file; the stored XML needs none of them.
        ''' </summary>
        Public Shared Function ReadSBF(ByVal file As String, ByVal user As String, ByVal password As String, ByVal superbase As String, ByVal flag As Boolean) As DataTable
            StatusMeldung = "Lese " & Path.GetFileName(file) & " ..."
            Dim table As New DataTable
            Using stream As FileStream = System.IO.File.OpenRead(file)
                table.ReadXml(stream)
            End Using
            StatusMeldung = Path.GetFileName(file) & ": " & table.Rows.Count & " Datensätze gelesen"
            Return table
        End Function
    End Class
End Namespace
