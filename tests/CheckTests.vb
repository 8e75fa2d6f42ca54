''' <summary>
''' Reads what the shared run kept as its window closed: each table's row count must be in the info
''' lines, and each check entry must carry its grade by name, 0 for an OK table and 3 for a class
''' error.
''' </summary>
<Collection("export run")>
Public Class CheckTests
    Private ReadOnly run As ExportRun

    Public Sub New(ByVal run As ExportRun)
        Me.run = run
    End Sub

    <Fact>
    Public Sub EveryTableIsCountedAndGraded()
        Assert.Contains("Tabelle KLASSEN.SBF enthält 3 Datensätze", run.Info)
        Assert.Contains("Tabelle BLKENN2.SBF enthält keine Datensätze", run.Info)
        Dim grades = run.Checks.Cast(Of FehlerSplanStrukt).ToDictionary(Function(c) c.m_Fehlername, Function(c) c.m_FehlerGrad)
        Assert.Equal(0, grades("SCHUELER.SBF_OK!"))
        Assert.Equal(1, grades("BLKENN2.SBF_DataFehler"))
        Assert.Equal(2, grades("PLANDAT2.SBF_FileFehler"))
        Assert.Equal(3, grades("KLAFehler: 6b"))
    End Sub
End Class
