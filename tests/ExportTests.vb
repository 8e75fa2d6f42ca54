''' <summary>
''' Each export file of the run: its header, one line per sample row, and the sample's values with the
''' value lists and the mappings picked in the dialogs in place.
''' </summary>
<Collection("export run")>
Public Class ExportTests
    ''' <summary>
    ''' Shared by every test in the "export run" collection, so the program runs once and each test
    ''' only reads its export folder and lists.
    ''' </summary>
    Private ReadOnly run As ExportRun

    Public Sub New(ByVal run As ExportRun)
        Me.run = run
    End Sub

    <Fact>
    Public Sub TeachersWithPersonalData()
        ' Lines returns the header too, so 4 lines mean three teacher rows.
        Assert.Equal(4, run.Lines("Lehrer.txt").Length)
        ' Row takes the single line that has MUE as a whole field; Single fails the test if no
        ' line or several lines have it.
        Dim mue = run.Row("Lehrer.txt", "MUE")
        Assert.Equal("Hauptstr.", mue("Privatstrasse"))
        Assert.Equal("12a", mue("HausNr"))
        Assert.Equal("Neustadt", mue("Wohnort"))
        ' A teacher's district is written in single quotes, unlike a company's or a pupil's
        ' district.
        Assert.Equal("'Hardt'", mue("Wohnortsteil"))
        Assert.Equal("118", mue("NationKZ"))
        Assert.Equal("1902", mue("Familienstand"))
        Assert.Equal("0", mue("AMS_KEIN_LBV_LEHRER_JN"))
        Assert.Equal("hmueller", mue("ANMELDENAME"))
        ' The password keeps its double quotes in the file.
        Assert.Equal("""Start123""", mue("PASSWORT"))
        ' Schmidt has no place: neither place nor district of the teacher before.
        Dim sch = run.Row("Lehrer.txt", "SCH")
        Assert.Equal("", sch("Wohnort"))
        ' With no district the quotes still stand, so the field is two quote marks, not empty.
        Assert.Equal("''", sch("Wohnortsteil"))
        Assert.Equal("163", sch("NationKZ"))
        Assert.Equal("1", sch("AMS_KEIN_LBV_LEHRER_JN"))
    End Sub

    <Fact>
    Public Sub TrainingCompanies()
        Assert.Equal(3, run.Lines("Betriebe.txt").Length)
        Dim hardt = run.Row("Betriebe.txt", "Maschinenbau Hardt GmbH")
        Assert.Equal("Neustadt", hardt("Ort"))
        Assert.Equal("Hardt", hardt("Ortsteil"))
        Assert.Equal("501", hardt("WL_WERTELISTE_ID5"))
        Assert.Equal("118", hardt("SG_STAATSANGEH_ID"))
        Assert.Equal("5", hardt("HausNr"))
        Dim sommer = run.Row("Betriebe.txt", "Druckerei Sommer KG")
        Assert.Equal("Karlsruhe", sommer("Ort"))
        ' A place without a district part leaves Ortsteil empty while the place is kept whole.
        Assert.Equal("", sommer("Ortsteil"))
    End Sub

    <Fact>
    Public Sub RoomsAndSubjectsAndDepartments()
        Assert.Equal(4, run.Lines("Raum.txt").Length)
        Assert.Equal("80", run.Row("Raum.txt", "Physiksaal")("QM"))
        Assert.Equal(7, run.Lines("Faecher.txt").Length)
        Assert.Equal("Französisch", run.Row("Faecher.txt", "F")("FachName"))
        ' Compared whole: each line, header included, ends with the field separator, so the last
        ' field is followed by "~".
        Assert.Equal({"AbtNr~AbtBez~KZAbtLeiter~NameAbtLeiter~", "1~Unterstufe~MUE~Müller~", "2~Oberstufe~SCH~Schmidt~"}, run.Lines("Abteilungen.txt"))
    End Sub

    <Fact>
    Public Sub ClassesWithTheirMappedClassType()
        Assert.Equal(4, run.Lines("Klasse.txt").Length)
        ' The class type comes from the first dialog, checked below; the run picks the entry whose
        ' short code is the S-Plan value, else the list's first entry.
        Assert.Equal("2401", run.Row("Klasse.txt", "5a")("KlassenArt"))
        Assert.Equal("2402", run.Row("Klasse.txt", "6b")("KlassenArt"))
        Assert.Equal("Werteliste SVN", run.DialogHeaders(0))
    End Sub

    <Fact>
    Public Sub PupilsWithTheirMappedValueLists()
        Dim lines = run.Lines("Schueler.txt")
        Assert.Equal(5, lines.Length)
        ' Every line must split into as many fields as the header, so no value may hold a "~".
        Assert.All(lines, Sub(l) Assert.Equal(lines(0).Split("~"c).Length, l.Split("~"c).Length))
        Dim rossi = run.Row("Schueler.txt", "Rossi")
        Assert.Equal("Neustadt", rossi("Wohnort"))
        Assert.Equal("Hardt", rossi("Wohnortsteil"))
        Assert.Equal("137", rossi("NationKZ"))
        Assert.Equal("3302", rossi("TeilnReligionIn"))
        Assert.Equal("2602", rossi("KonfessKnz"))
        Assert.Equal({"9001", "9002", "9003"}, {rossi("Sprache1"), rossi("Sprache2"), rossi("Sprache3")})
        Assert.Equal("3903", rossi("Muttersprache"))
        Assert.Equal("6402", rossi("ZugKZ"))
        Assert.Equal("05.06.2006", rossi("Geburtsdatum"))
        Dim yilmaz = run.Row("Schueler.txt", "Emre")
        Assert.Equal({"4711", "4712", "0"}, {yilmaz("ESFSFID1"), yilmaz("ESFSFID2"), yilmaz("ESFSFID3")})
        ' The last pupil's line ends with the field J and the closing separator.
        Assert.Equal("J~", lines(4).Substring(lines(4).Length - 2))
        ' Headers in the order the dialogs first appeared; a dialog seen again is not added twice.
        Assert.Equal({"Werteliste SVN", "S-Plan Bezeichner der Werteliste zuordnen", "Werteliste Religionsunterricht(33)",
                      "Werteliste Konfession(26)", "Werteliste Fremdsprache(90)", "Werteliste Muttersprache(39)", "Werteliste Profil(64)"},
                     run.DialogHeaders)
        ' The help was opened from the "(39)" dialog before that dialog was answered, and its
        ' window bears the dialog's header as title.
        Assert.Equal("Werteliste Muttersprache(39)", run.HelpTitle)
        Assert.NotNull(run.HelpImage)
    End Sub

    <Fact>
    Public Sub Careers()
        Assert.Equal({"LAUFBAHNID~KLLEHRERKZ~SCHUELERID~KlassenKZ~EintrittKlasse~AustrittKlasse~LaufbahnTxt~",
                      "1~MUE~1~5a~01.08.2024~~Aufnahme in Klasse 5~",
                      "2~SCH~3~11~01.08.2023~31.07.2024~Klasse 11~",
                      "3~SCH~3~12~01.08.2024~~Kursstufe 1~"}, run.Lines("Laufbahn.txt"))
    End Sub

    <Fact>
    Public Sub CourseChoices()
        ' Skip(1) drops the header; pupil 3 has four course rows and pupil 4 three, in that order.
        Assert.Equal({"3~1~0~1~0~0~0~0~D~", "3~1~0~2~0~0~0~0~M~", "3~1~0~1~0~0~0~0~F~", "3~0~1~1~0~0~0~0~PH~",
                      "4~1~0~1~0~0~0~0~D~", "4~1~0~2~0~0~0~0~M~", "4~0~1~1~0~0~0~0~L~"}, run.Lines("Kurswahl.txt").Skip(1))
    End Sub
End Class
