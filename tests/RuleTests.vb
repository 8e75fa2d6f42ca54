''' <summary>The rules the exports rest on, called on the main window as the exports call them.</summary>
Public Class RuleTests
    Implements IDisposable

    Private ReadOnly form As New MasterForm

    Public Sub New()
        form.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Dispose()
    End Sub

    ''' <summary>
    ''' Hauptstr. 12a loses its number, while Am Markt and B3 7 stay whole with an empty number.
    ''' </summary>
    <Theory>
    <InlineData("Hauptstr. 12a", "Hauptstr.", "12a")>
    <InlineData("Am Markt", "Am Markt", "")>
    <InlineData("B3 7", "B3 7", "")>
    Public Sub StreetIsSplitFromItsHouseNumber(ByVal street As String, ByVal expectedStreet As String, ByVal expectedNumber As String)
        ' The street goes in an array because HausNr takes it by reference: reflection writes the
        ' shortened street back into args(0) and returns the house number.
        Dim args() As Object = {street}
        Assert.Equal(expectedNumber, Ui.Invoke(form, "HausNr", args))
        Assert.Equal(expectedStreet, args(0))
    End Sub

    <Fact>
    Public Sub NationalityIsLookedUpByCodeOrName()
        ' Found by code, as 000 and TR, or by name, as italienisch; an unknown value gives the
        ' string "0".
        Assert.Equal("118", Ui.Invoke(form, "GetStaatsAngehID2", "000"))
        Assert.Equal("163", Ui.Invoke(form, "GetStaatsAngehID2", "TR"))
        Assert.Equal("137", Ui.Invoke(form, "GetStaatsAngehID2", "italienisch"))
        Assert.Equal("0", Ui.Invoke(form, "GetStaatsAngehID2", "XX"))
    End Sub

    <Fact>
    Public Sub ValueListEntryIsFoundInItsOwnListOnly()
        ' The entry is found by its short or its full text, but only in the list whose id is
        ' passed: the same text in list 26 gives 0.
        Assert.Equal(1902, Ui.Invoke(form, "GetWerteliste_WL_WERTELISTE_ID", "verh.", "19"))
        Assert.Equal(1902, Ui.Invoke(form, "GetWerteliste_WL_WERTELISTE_ID", "verheiratet", "19"))
        Assert.Equal(0, Ui.Invoke(form, "GetWerteliste_WL_WERTELISTE_ID", "verh.", "26"))
        Assert.Equal(700, Ui.Invoke(form, "GetKonfessionID", "unbekannt"))
    End Sub

    <Fact>
    Public Sub LookupsPassOverEmptyCellsOfTheValueLists()
        ' Puts a row with only its first cell set at the head of three lists, so each lookup meets
        ' empty cells before the real entries and must still give the same answers.
        Dim lists As DataSet = Ui.GetField(form, "m_DS_Referenzlisten")
        For Each name As String In {"SVN_SD_STAATSANGEH", "SVN_SD_AUSBILDUNGSBERUF", "SVN_SD_KAMMERBEZIRK"}
            Dim blank As DataRow = lists.Tables(name).NewRow
            blank(0) = "99"
            lists.Tables(name).Rows.InsertAt(blank, 0)
        Next
        Assert.Equal("163", Ui.Invoke(form, "GetStaatsAngehID2", "TR"))
        Assert.Equal(1, Ui.Invoke(form, "getAberufiD", "6311"))
        Assert.Equal(1, Ui.Invoke(form, "GetKammerbezirkID", "IHK-KA"))
        Assert.Equal(0, Ui.Invoke(form, "GetKammerbezirkID", ""))
    End Sub

    <Fact>
    Public Sub LessonWithoutRoomIsFoundAsDuplicate()
        Dim lessons As DataTable = Table("Stunde", "LehrerName", "LehrerID", "KursName", "RaumName", "KursID")
        lessons.Rows.Add("1", "Müller", "7", "D", DBNull.Value, "11")
        Dim lesson As DataRow = lessons.NewRow
        ' A new, detached row with the same values, so it is compared with the table's row rather
        ' than found as itself.
        lesson.ItemArray = lessons.Rows(0).ItemArray
        Assert.True(Ui.Invoke(form, "verifyUE", lessons, lesson))
        lesson("KursID") = "12"
        Assert.False(Ui.Invoke(form, "verifyUE", lessons, lesson))
    End Sub

    <Fact>
    Public Sub CourseChoiceFlagsComeFromEachStudentsOwnExamSubjects()
        Dim abi As DataTable = Table("SchuelerID", "RegKZ", "NBW4schrFach", "NBWBLLmundlPF", "NBWmundlFach", "NBW_Mdl")
        abi.Rows.Add("3", "NGVOBW2001", "F", "N", "PH", "G")
        abi.Rows.Add("4", "NGVOBW2001", "", "N", "", "")
        Dim obkopf As DataTable = Table("SchuelerID")
        ' Typed Integer, unlike the helper's string columns, so the year is stored as the number
        ' 13.
        obkopf.Columns.Add("JgStufe", GetType(Integer))
        obkopf.Columns.Add("KKF1")
        obkopf.Rows.Add("3", 13, "D")
        obkopf.Rows.Add("3", 13, "D")
        obkopf.Rows.Add("4", 13, "M")
        Dim fachwahl As DataTable = Table("SchuelerID", "FachKZ", "In131")
        fachwahl.Rows.Add("3", "G", "J")
        fachwahl.Rows.Add("4", "D", "J")
        Dim kurswahl As DataTable = Table("KW_SCHUELER_KURSWAHL_ID", "KW_SCH_SCHUELER_ID", "SPLANFachKZ", "KW_IST_SCHRIFTL_PRUEFUNG", "KW_IST_MUENDL_PRUEFUNG", "KW_KURSNUMMER_GESAMT",
                                          "KW_KURSNUMMER_1_1", "KW_KURSNUMMER_1_2", "KW_KURSNUMMER_2_1", "KW_KURSNUMMER_2_2", "KW_KST_KLASSE_STUNDENTAFEL_ID")

        ' Called as a shared method, without the window; the course and pupil tables are empty,
        ' and the target has only its columns.
        Dim rows = ImpSPkurswahl.FillSVN_SCHUELER_KURSWAHL(abi, obkopf, fachwahl, Table("KursID"), Table("SchuelerId"), kurswahl).Rows.Cast(Of DataRow)
        ' The second oral subject (NBW_Mdl) of pupil 3; pupil 4 has one year-13 row only, so no written subject.
        Assert.Equal({"3:G:0:1", "4:D:0:0"}, rows.Select(Function(r) String.Join(":", r("KW_SCH_SCHUELER_ID"), r("SPLANFachKZ"), r("KW_IST_SCHRIFTL_PRUEFUNG"), r("KW_IST_MUENDL_PRUEFUNG"))))
    End Sub

    <Fact>
    Public Sub ReportCardHeadTakesJAsYes()
        Dim zeugnis As DataTable = Table("hSabschlußjn", "RSAbschlußJN", "FHReifeJN")
        ' Rows.Add returns the new row, passed straight in with J in all three flags, each of
        ' which must come out True.
        Dim kopf As APT_ZEUGNIS_KOPF = Ui.Invoke(form, "createZeugnis_Kopf", zeugnis.Rows.Add("J", "J", "J"), "1", "1", "1")
        Assert.Equal({True, True, True}, {kopf.ZEK_ABSCHL_HAUPTSCHULE_JN, kopf.ZEK_ABSCHL_REALSCHULE_JN, kopf.ZEK_FACHHOCHSCHULREIFE_JN})
    End Sub

    <Fact>
    Public Sub TeacherWithoutAbbreviationLeavesTheClassTimetables()
        ' A class timetable file exists before the run, so the test can see whether the run
        ' removes it.
        Dim classDay As String = IO.Path.Combine(NewExport().GetMerkerMasterschool, "XML", "STP", "5a", "5a.xml")
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(classDay))
        IO.File.WriteAllText(classDay, "<NewDataSet />")
        ' Loads the class table, then the teacher table, whose returned table gets an all-empty
        ' row: a teacher with no abbreviation.
        Ui.Invoke(form, "readIT", "KLASSEN.SBF")
        Dim teachers As DataTable = Ui.Invoke(form, "readIT", "LEHRER.SBF")
        teachers.Rows.Add(teachers.NewRow)

        ' Any message box is recorded and closed; other forms get no answer.
        Ui.Drive(Sub() Ui.Invoke(form, "btnGENLehrerSTP_Click", form, EventArgs.Empty), Sub(f) Return)

        Assert.True(IO.File.Exists(classDay))
    End Sub

    <Fact>
    Public Sub AbbrechenStopsTheRunningExport()
        Dim steuerung As SteuerungAssistent = NewExport()
        steuerung.m_merkerAssi4.blPersonal = True
        Ui.Invoke(form, "readIT", "LEHRER.SBF")

        Ui.Invoke(form, "activateForm", False)
        ' Abbrechen is clicked before the import starts; the import must then stop and leave only
        ' the header in Lehrer.txt.
        form.btnAbbrechen.PerformClick()
        Ui.Invoke(form, "btnIMPLehrer_Click", form, EventArgs.Empty)

        Assert.Equal("abbrechen....", form.btnAbbrechen.Text)
        Assert.Contains("*****Lehrerimport abgebrochen*****", form.lbxInfo.Items.Cast(Of String))
        Assert.Single(IO.File.ReadAllLines(IO.Path.Combine(steuerung.GetMerkerMasterschool, "Lehrer.txt")))
    End Sub

    ''' <summary>Points the main window at the sample S-Plan folder and a new export folder, as the wizard leaves them.</summary>
    Private Function NewExport() As SteuerungAssistent
        ' A folder of its own per call, named by a GUID in N format, so runs do not share export
        ' files.
        Dim export As String = IO.Path.Combine(IO.Path.GetTempPath, "rendavex-" & Guid.NewGuid.ToString("N"))
        IO.Directory.CreateDirectory(export)
        ' Built on the window's own value lists and stored in its private m_Steuerung field, so
        ' the window's methods read these folders.
        Dim steuerung As New SteuerungAssistent(Ui.GetField(form, "m_DS_Referenzlisten"))
        steuerung.SetMerkerSplan(Ui.RepoPath("stubs/splan"))
        steuerung.SetMerkerMasterschool(export)
        Ui.SetField(form, "m_Steuerung", steuerung)
        Return steuerung
    End Function

    ''' <summary>
    ''' Columns added by name only are of type String, so every value is stored as text.
    ''' </summary>
    Private Shared Function Table(ByVal ParamArray columns() As String) As DataTable
        Dim result As New DataTable
        For Each column As String In columns
            result.Columns.Add(column)
        Next
        Return result
    End Function
End Class
