''' <summary>
''' Builds course-choice rows from several imported tables. For each row of dtAbiDaten it works out
''' the student's written and oral exam subjects, then writes one output row for each subject marked
''' as chosen for the first half of year 13. NOSBGVOPrfFaD works out the exam subjects: it first
''' merges the OBKOPF subject fields through OSGetOBKXFacher, then applies one of two rules selected
''' by RegKZ. GetKursNummer and KAGetKrsNr cut a course number out of the matching course's
''' designation. Optional columns are added to the input tables before those lookups, and
''' OSGetOBKXFacher rewrites OBKOPF rows in place with string values.
''' </summary>
Public Class ImpSPkurswahl

    ''' <summary>
    ''' Appends rows to the caller's dtSVN_SCHUELER_KURSWAHL and returns that same table, so rows
    ''' already in it are kept. Output IDs come from one counter shared by all students. It starts
    ''' at 0 and is decremented before each dtFachwahl row is tested. IDs are therefore negative and
    ''' unique within one call, with gaps for skipped rows: three rows where only the second is
    ''' chosen produce just the ID -2.
    ''' </summary>
    Public Shared Function FillSVN_SCHUELER_KURSWAHL(ByVal dtAbiDaten As DataTable, ByVal dtObkopf As DataTable, ByVal dtFachwahl As DataTable, ByVal dtKURSE As DataTable, ByVal dtKURSBELG As DataTable, dtSVN_SCHUELER_KURSWAHL As DataTable) As DataTable
        Dim iEstatID As Integer
        Dim strSP_JGST As String
        Dim strSPFachKZ As String

        Dim rowsSPKurse() As DataRow
        Dim strFilter As String

        Dim i_SPKurse As Integer
        Dim iID As Integer

        Dim raFachwahl As DataRow
        Dim raKURSWAHL As DataRow
        Dim DeskPF As String
        Dim DeskNF As String
        Dim KKF1 As String
        Dim KKF2 As String
        Dim KKF3 As String
        Dim MdlFach As String
        Dim SchrFach1 As String
        Dim SchrFach2 As String
        Dim SchrFach3 As String
        Dim SchrFach4 As String
        Dim SchrF4Kombi As String
        Dim MdlUKFFach As String
        Dim Dop1 As String
        Dim Dop2 As String


        iID = 0

        Dim strSchuelerID As String
        Dim dummy2 As String

        For i As Integer = 0 To dtAbiDaten.Rows.Count - 1

            ' These values are reset for every student, so a student whose lookups find nothing
            ' gets no subjects of the student before.
            DeskPF = "" 'Fach im OBKOPF.PF - Feld
            DeskNF = "" 'Fach im OBKOPF.NF - Feld
            KKF1 = ""
            KKF2 = ""
            KKF3 = ""
            SchrFach1 = ""
            SchrFach2 = ""
            SchrFach3 = ""
            SchrFach4 = ""
            SchrF4Kombi = ""
            MdlFach = ""
            MdlUKFFach = ""
            Dop1 = ""
            Dop2 = ""

            '
            ' schriftl und Mdl Fächer aus ABidaten holen
            '

            strSchuelerID = CStr(dtAbiDaten.Rows(i)("SchuelerID"))

            ' The output student ID is the SchuelerID string converted to an integer.
            iEstatID = GetEstatIDFromSchuelerID(strSchuelerID)

            ' The year level is fixed at 13. This selects the dtFachwahl column In131 below and
            ' the course year in GetKursNummer.
            strSP_JGST = "13"


            ' Each probe reads ColumnName on the column looked up by name; a missing column makes
            ' that access throw, and the column is then added. NOSBGVOPrfFaD reads these columns,
            ' and an added column holds DBNull, which ToString turns into an empty string. The
            ' probes run for every student but only add columns on the first pass.
            Try
                dummy2 = dtAbiDaten.Columns("NBWBLLmundlPF").ColumnName
            Catch ex1 As Exception
                dtAbiDaten.Columns.Add("NBWBLLmundlPF")
            End Try
            Try
                dummy2 = dtAbiDaten.Columns("NBW_Mdl").ColumnName
            Catch ex1 As Exception
                dtAbiDaten.Columns.Add("NBW_Mdl")
            End Try


            Try
                dummy2 = dtAbiDaten.Columns("NBW_PF").ColumnName
            Catch ex1 As Exception
                dtAbiDaten.Columns.Add("NBW_PF")
            End Try

            Try
                dummy2 = dtAbiDaten.Columns("NBW_NF").ColumnName
            Catch ex1 As Exception
                dtAbiDaten.Columns.Add("NBW_NF")
            End Try

            Try
                dummy2 = dtAbiDaten.Columns("DOP1").ColumnName
            Catch ex1 As Exception
                dtAbiDaten.Columns.Add("DOP1")
            End Try

            Try
                dummy2 = dtAbiDaten.Columns("DOP2").ColumnName
            Catch ex1 As Exception
                dtAbiDaten.Columns.Add("DOP2")
            End Try

            Try
                dummy2 = dtAbiDaten.Columns("NBWKKFNiSchri").ColumnName
            Catch ex1 As Exception
                dtAbiDaten.Columns.Add("NBWKKFNiSchri")
            End Try

            Try
                dummy2 = dtAbiDaten.Columns("NBWNormFSchri").ColumnName
            Catch ex1 As Exception
                dtAbiDaten.Columns.Add("NBWNormFSchri")
            End Try

            ' dtObkopf gets the same treatment for the fields that OSGetOBKXFacher reads and
            ' rewrites.
            Try
                dummy2 = dtObkopf.Columns("NF").ColumnName
            Catch ex1 As Exception
                dtObkopf.Columns.Add("NF")
            End Try

            Try
                dummy2 = dtObkopf.Columns("KKF1").ColumnName
            Catch ex1 As Exception
                dtObkopf.Columns.Add("KKF1")
            End Try

            Try
                dummy2 = dtObkopf.Columns("KKF2").ColumnName
            Catch ex1 As Exception
                dtObkopf.Columns.Add("KKF2")
            End Try

            Try
                dummy2 = dtObkopf.Columns("KKF3").ColumnName
            Catch ex1 As Exception
                dtObkopf.Columns.Add("KKF3")
            End Try

            Try
                dummy2 = dtObkopf.Columns("PF").ColumnName
            Catch ex1 As Exception
                dtObkopf.Columns.Add("PF")
            End Try

            ' Fills the fourteen ByRef subject variables for this student; any it leaves untouched
            ' stay empty from the reset above.
            NOSBGVOPrfFaD(KKF1, KKF2, KKF3, DeskPF, DeskNF, SchrFach1, SchrFach2, SchrFach3, SchrFach4, SchrF4Kombi, MdlFach, MdlUKFFach, Dop1, Dop2, strSchuelerID, strSP_JGST, dtAbiDaten, dtObkopf)


            ' schriftl und Mdl Fächer aus ABidaten holen
            '


            '
            ' Suche alle Einträge für Schüler in dtFachwahl        (alle Fächer des Schülers würde ich nehmen)
            '
            strFilter = "SchuelerID = '" + strSchuelerID + "'"
            ' Every dtFachwahl row of the student is a candidate; the ID is compared as a quoted
            ' string.
            rowsSPKurse = dtFachwahl.Select(strFilter)

            '
            ' ID für SVN_SCHUELER_KURSWAHL wir länger: Negativ hochzählen (weil die Id`s sowieso unsinn sind)
            '
            For i_SPKurse = 0 To rowsSPKurse.Length - 1

                ' The counter moves before the chosen-check, which is what leaves gaps in the IDs.
                iID -= 1

                raFachwahl = rowsSPKurse(i_SPKurse)

                '
                ' wenn das Fach in einem JGST1 (also 12.1 (SPKURSE-title:IN12_1)) oder JGST2 (also 13.1 - Halbjahr (SPKURSE-title:IN13_1)) gewählt ist
                '
                If (raFachwahl("In" + strSP_JGST + "1").ToString() = "J") Then

                    ' Only rows whose In131 value reads "J" get here; any other value, including
                    ' DBNull, skips the subject.
                    strSPFachKZ = CStr(raFachwahl("FachKZ"))

                    '
                    ' add row to new SP table
                    '
                    raKURSWAHL = dtSVN_SCHUELER_KURSWAHL.NewRow()

                    raKURSWAHL("KW_SCHUELER_KURSWAHL_ID") = iID
                    raKURSWAHL("KW_SCH_SCHUELER_ID") = iEstatID
                    raKURSWAHL("SPLANFachKZ") = strSPFachKZ


                    ' A subject counts as written when its code equals any of the four written
                    ' slots from NOSBGVOPrfFaD.
                    If strSPFachKZ = SchrFach1 Or strSPFachKZ = SchrFach2 Or strSPFachKZ = SchrFach3 Or strSPFachKZ = SchrFach4 Then
                        raKURSWAHL("KW_IST_SCHRIFTL_PRUEFUNG") = 1
                    Else
                        raKURSWAHL("KW_IST_SCHRIFTL_PRUEFUNG") = 0
                    End If


                    ' When NBWBLLmundlPF was "J", MdlFach holds the literal "BLL" and MdlUKFFach
                    ' is empty, so only a FachKZ equal to "BLL" is flagged oral.
                    If strSPFachKZ = MdlFach Or strSPFachKZ = MdlUKFFach Then
                        raKURSWAHL("KW_IST_MUENDL_PRUEFUNG") = 1
                    Else
                        raKURSWAHL("KW_IST_MUENDL_PRUEFUNG") = 0
                    End If


                    ' Only the overall course number is looked up; the four half-year course
                    ' numbers are always written as 0.
                    raKURSWAHL("KW_KURSNUMMER_GESAMT") = GetKursNummer(strSchuelerID, strSP_JGST, strSPFachKZ, dtKURSE, dtKURSBELG)
                    raKURSWAHL("KW_KURSNUMMER_1_1") = 0
                    raKURSWAHL("KW_KURSNUMMER_1_2") = 0
                    raKURSWAHL("KW_KURSNUMMER_2_1") = 0
                    raKURSWAHL("KW_KURSNUMMER_2_2") = 0

                    raKURSWAHL("KW_KST_KLASSE_STUNDENTAFEL_ID") = GetKW_KST_KLASSE_STUNDENTAFEL_ID(strSPFachKZ, strSchuelerID)

                    dtSVN_SCHUELER_KURSWAHL.Rows.Add(raKURSWAHL)

                End If

            Next


        Next


        Return dtSVN_SCHUELER_KURSWAHL

    End Function


    ''' <summary>
    ''' Converts the ID with Convert.ToInt32, so "42" gives 42. A value that cannot be converted,
    ''' such as "A7", gives the fixed value 111111 instead of throwing.
    ''' </summary>
    Private Shared Function GetEstatIDFromSchuelerID(ByVal SchuelerID As Object) As Integer
        'Benötigt für den Zugriff auf SVN_SCHUELER
        Dim iResult As Integer

        Try
            iResult = Convert.ToInt32(SchuelerID)

        Catch ex1 As Exception
            iResult = 111111
        End Try

        Return iResult

    End Function

    Private Shared Function GetKW_KST_KLASSE_STUNDENTAFEL_ID(ByVal FachKZ As Object, ByVal SchuelerID As Object) As Integer

        Return -1

    End Function

    ''' <summary>
    ''' Finds the student's memberships in dtKURSBELG and looks each KursID up in dtKURSE for year
    ''' JGST and half-year 1. When exactly one course matches and its FachKZ equals the subject, the
    ''' number is cut from the course's designation. The loop does not stop at a hit, so the last
    ''' matching membership wins, and no match leaves 0. Cuts that fail, and results that cannot
    ''' become an Integer (an empty string, for example), throw inside the Try and also give 0.
    ''' </summary>
    Public Shared Function GetKursNummer(SchuelerID As String, ByVal JGST As String, ByVal FachKZ As String, dtKURSE As DataTable, dtKURSBELG As DataTable) As Integer

        Dim KBaFilter As String
        Dim rowsKURSBELG() As DataRow
        Dim rwKA() As DataRow

        Dim iKrsID As Integer

        iKrsID = 0

        KBaFilter = "SchuelerId = '" + SchuelerID + "'"
        rowsKURSBELG = dtKURSBELG.Select(KBaFilter)
        If rowsKURSBELG.Length > 0 Then
            For iKx As Integer = 0 To rowsKURSBELG.Length - 1
                'Prüfen ob Kurs angehört. Kurse die mit JGSTHJ oder zumndest FachKZ übereinstimmen
                KBaFilter = "KursID = '" + rowsKURSBELG(iKx)("KursID") + "' AND Jahrgang = '" + JGST + "' AND Halbjahr = '1' "
                rwKA = dtKURSE.Select(KBaFilter)
                If rwKA.Length = 1 Then
                    ' The course's FachKZ must equal the requested subject exactly; a membership
                    ' in another subject's course is ignored.
                    If rwKA(0)("FachKZ") = FachKZ Then
                        Try
                            ' JGST + "1" gives "131" for year 13, the suffix that KAGetKrsNr
                            ' removes from the end of the designation.
                            iKrsID = KAGetKrsNr(rwKA(0)("Kursbezeichnung"), JGST + "1", FachKZ, rwKA(0)("Kursart"))
                        Catch ex As Exception
                            'FAIL: System.ArgumentException: '-1' ist kein gültiger Wert für 'length'
                            iKrsID = 0
                        End Try
                    End If
                End If

            Next

        End If

        Return iKrsID
    End Function

    ''' <summary>
    ''' Cuts the course number out of a designation laid out as FachKZ, separator, course part,
    ''' separator, JGSTHJ. For other kinds the trailing JGSTHJ and its separator go first. With KB
    ''' "M 2 131", FachKZ "M" and JGSTHJ "131", KBa becomes "M 2", and a GK then yields "2". LK
    ''' drops three more leading characters and NK six, so the LK designation "M LK 2 131" also
    ''' yields "2". A designation shorter than these cuts hands Left or Right a negative length,
    ''' which throws.
    ''' </summary>
    Private Shared Function KAGetKrsNr(KB As String, JGSTHJ As String, FachKZ As String, KursArt As String) As Object
        Dim KrsNr As String = ""

        If KursArt = "AG" Then
            ' AG strips only the leading FachKZ and one separator and keeps any suffix: "Ch 4"
            ' with FachKZ "Ch" yields "4".
            KrsNr = Right(KB, KB.Length - FachKZ.Length - 1)
        Else
            Select Case KursArt
                Case "NK"
                    ' An NK designation without "Std." is cut as a GK.
                    If InStr(KB, "Std.") = 0 Then
                        'wars doch
                        KursArt = "GK"
                    End If

            End Select

            Dim KBa As String = Left(KB, KB.Length - JGSTHJ.Length - 1)

            Select Case KursArt
                Case "GK"
                    KrsNr = Right(KBa, KBa.Length - FachKZ.Length - 1)
                Case "LK"
                    KrsNr = Right(KBa, KBa.Length - FachKZ.Length - 1 - 3)
                Case "NK"
                    'Mach ich mit Left dann gehts richtig
                    KrsNr = Right(KBa, KBa.Length - FachKZ.Length - 1 - 6)
            End Select
        End If


        Return KrsNr
    End Function

    ''' <summary>
    ''' Works out a student's exam subjects into the ByRef outputs. KKF1 to KKF3, PF and NF come
    ''' from OSGetOBKXFacher, always for year 13 whatever JGST holds. Everything else is read from
    ''' the student's dtAbiDaten row, and only when exactly one such row exists. RegKZ selects the
    ''' rule: BGVOBW2002 and NGVOBW2001 are handled, and any other value leaves the written and oral
    ''' outputs as passed in.
    ''' </summary>
    Shared Sub NOSBGVOPrfFaD(ByRef KKF1 As String, ByRef KKF2 As String, ByRef KKF3 As String, ByRef PF As String, ByRef NF As String, _
                             ByRef SchrFach1 As String, ByRef SchrFach2 As String, ByRef SchrFach3 As String, ByRef SchrFach4 As String, _
                             ByRef SchrF4Kombi As String, ByRef MdlFach1 As String, ByRef MdlUKFFach As String, ByRef Dop1 As String, _
                             ByRef Dop2 As String, SchuelerID As String, JGST As String, dtAbiDaten As DataTable, dtObkopf As DataTable)
        Dim Ra As DataRow()
        Dim rw As DataRow
        Dim Filter As String

        Dim SchrFrNF As String
        Dim SchrFrNiMdl As String

        OSGetOBKXFacher(KKF1, KKF2, KKF3, NF, PF, SchuelerID, "13", dtObkopf)
        Filter = "SchuelerID = '" + SchuelerID + "'"
        Ra = dtAbiDaten.Select(Filter)
        If Ra.Length = 1 Then
            rw = Ra(0)

            Dop1 = rw("DOP1").ToString()
            Dop2 = rw("DOP2").ToString()

            ' SchrFrNiMdl picks which KKF subject is left out of the written slots, and SchrFrNF
            ' is the subject written in its place.
            SchrFrNiMdl = (rw("NBWKKFNiSchri").ToString())
            SchrFrNF = (rw("NBWNormFSchri").ToString())

            If rw("RegKZ").ToString() = "BGVOBW2002" Then

                ' Under this rule the PF subject is always the first written subject.
                SchrFach1 = PF

                ' With nothing left out and all three KKF filled, the KKF subject named in DOP1 or
                ' DOP2 moves to SchrFach2 and the other two keep their order. If none is named
                ' there, KKF1 to KKF3 fill slots 2 to 4 in order.
                If SchrFrNiMdl = "" And KKF1 <> "" And KKF2 <> "" And KKF3 <> "" Then
                    If Dop1 = KKF1 Or Dop2 = KKF1 Then
                        SchrFach2 = KKF1
                        SchrFach3 = KKF2
                        SchrFach4 = KKF3
                    Else
                        If Dop1 = KKF2 Or Dop2 = KKF2 Then
                            SchrFach2 = KKF2
                            SchrFach3 = KKF1
                            SchrFach4 = KKF3
                        Else
                            If Dop1 = KKF3 Or Dop2 = KKF3 Then
                                SchrFach2 = KKF3
                                SchrFach3 = KKF1
                                SchrFach4 = KKF2
                            Else
                                SchrFach2 = KKF1
                                SchrFach3 = KKF2
                                SchrFach4 = KKF3
                            End If
                        End If
                    End If
                Else
                    ' Otherwise the left-out KKF field, or an empty one, is replaced by SchrFrNF,
                    ' and again a subject named in DOP1 or DOP2 takes SchrFach2. And binds tighter
                    ' than Or, so the Dop2 <> "" guard applies only to the DOP2 comparison.
                    If SchrFrNiMdl = KKF1 Or KKF1 = "" Then
                        If Dop1 = SchrFrNF Or Dop2 = SchrFrNF And Dop2 <> "" Then
                            SchrFach2 = SchrFrNF
                            SchrFach3 = KKF2
                            SchrFach4 = KKF3
                        Else
                            If Dop1 = KKF2 Or Dop2 = KKF2 Then
                                SchrFach2 = KKF2
                                SchrFach4 = SchrFrNF
                                SchrFach3 = KKF3
                            Else
                                If Dop1 = KKF3 Or Dop2 = KKF3 Then
                                    SchrFach2 = KKF3
                                    SchrFach4 = SchrFrNF
                                    SchrFach3 = KKF2
                                Else
                                    SchrFach2 = KKF2
                                    SchrFach3 = KKF3
                                    SchrFach4 = SchrFrNF
                                End If
                            End If
                        End If
                    Else
                        ' Example: KKF1 D, KKF2 E, KKF3 M, left-out E, SchrFrNF Ph and DOP1 M pass
                        ' the first two tests without a match and give SchrFach2 M, SchrFach3 D
                        ' and SchrFach4 Ph.
                        If SchrFrNiMdl = KKF2 Or KKF2 = "" Then
                            If Dop1 = KKF1 Or Dop2 = KKF1 Then
                                SchrFach2 = KKF1
                                SchrFach4 = SchrFrNF
                                SchrFach3 = KKF3
                            Else
                                If Dop1 = SchrFrNF Or Dop2 = SchrFrNF And Dop2 <> "" Then
                                    SchrFach2 = SchrFrNF
                                    SchrFach3 = KKF1
                                    SchrFach4 = KKF3
                                Else
                                    If Dop1 = KKF3 Or Dop2 = KKF3 Then
                                        SchrFach2 = KKF3
                                        SchrFach3 = KKF1
                                        SchrFach4 = SchrFrNF
                                    Else
                                        SchrFach2 = KKF1
                                        SchrFach3 = KKF3
                                        SchrFach4 = SchrFrNF
                                    End If
                                End If
                            End If
                        Else
                            ' If the left-out subject equals none of the KKF fields and none is
                            ' empty, no branch assigns, and SchrFach2 to SchrFach4 stay as passed
                            ' in.
                            If SchrFrNiMdl = KKF3 Or KKF3 = "" Then
                                If Dop1 = KKF1 Or Dop2 = KKF1 Then
                                    SchrFach2 = KKF1
                                    SchrFach3 = KKF2
                                    SchrFach4 = SchrFrNF
                                Else
                                    If Dop1 = KKF2 Or Dop2 = KKF2 Then
                                        SchrFach2 = KKF2
                                        SchrFach3 = KKF1
                                        SchrFach4 = SchrFrNF
                                    Else
                                        If Dop1 = SchrFrNF Or Dop2 = SchrFrNF And Dop2 <> "" Then
                                            SchrFach2 = SchrFrNF
                                            SchrFach3 = KKF1
                                            SchrFach4 = KKF2
                                        Else
                                            SchrFach2 = KKF1
                                            SchrFach3 = KKF2
                                            SchrFach4 = SchrFrNF
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If

                ' Oral subjects come straight from the row. "J" in NBWBLLmundlPF replaces them
                ' with "BLL" and clears the UKF oral subject. "S" instead puts "BLL" into the
                ' fourth written slot, overwriting the choice made above.
                MdlFach1 = rw("NBWmundlFach").ToString()
                MdlUKFFach = rw("NBW_Mdl").ToString()

                If rw("NBWBLLmundlPF").ToString() = "J" Then
                    MdlFach1 = "BLL"
                    MdlUKFFach = ""
                Else
                    If rw("NBWBLLmundlPF").ToString() = "S" Then
                        'Siehe EXCEL Tabelle FoFi 9.x (in der mir vorliegenden Version Edited 22.05.08 2008)
                        SchrFach4 = "BLL"
                    End If
                End If

            Else
                If rw("RegKZ").ToString() = "NGVOBW2001" Then

                    ' Under NGVOBW2001 the three KKF subjects are written subjects 1 to 3. The
                    ' fourth is NBW4schrFach unless NBW_NF, or failing that NBW_PF, is filled;
                    ' that subject then takes slot 4 and NBW4schrFach moves to SchrF4Kombi.
                    ' Example: NBW4schrFach Bio, empty NBW_NF and NBW_PF Ch give SchrFach4 Ch and
                    ' SchrF4Kombi Bio.
                    SchrFach1 = KKF1
                    SchrFach2 = KKF2
                    SchrFach3 = KKF3

                    SchrFach4 = rw("NBW4schrFach").ToString()

                    If rw("NBW_NF").ToString() <> "" Then
                        SchrFach4 = rw("NBW_NF").ToString()
                        SchrF4Kombi = rw("NBW4schrFach").ToString()
                    Else
                        If rw("NBW_PF").ToString() <> "" Then
                            SchrFach4 = rw("NBW_PF").ToString()
                            SchrF4Kombi = rw("NBW4schrFach").ToString()
                        End If
                    End If

                    ' Oral handling follows the other rule, except that there is no "S" case here,
                    ' so the fourth written slot is never replaced.
                    If rw("NBWBLLmundlPF").ToString() = "J" Then


                        MdlFach1 = "BLL"
                        MdlUKFFach = ""

                    Else

                        Try
                            MdlFach1 = rw("NBWmundlFach").ToString()
                            MdlUKFFach = rw("NBW_Mdl").ToString()
                        Catch errv As Exception
                            MdlUKFFach = ""
                        End Try

                    End If

                End If
            End If

        End If

    End Sub

    ' OSGetOBKXFacher returns subject names from OBKOPF from strJGST (maybe should be changed to end_jgst)
    Shared Sub OSGetOBKXFacher(ByRef KKF1 As String, ByRef KKF2 As String, ByRef KKF3 As String, ByRef NF As String, ByRef PF As String, _
                               SchuelerID As String, JGST As String, dtOBKOPF As DataTable)
        Dim Ra As DataRow()
        Dim Filter As String

        ' The year is compared unquoted, as a number. The ByRef outputs are written only when
        ' exactly two rows match, and otherwise stay as passed in.
        Filter = "SchuelerID = '" + SchuelerID + "' AND JgStufe = " + JGST
        Ra = dtOBKOPF.Select(Filter)
        If Ra.Length = 2 Then
            ' Each field is written back into the table as its string form, so DBNull becomes an
            ' empty string before the comparisons below; this also changes dtOBKOPF for any later
            ' reader.
            Ra(0)("KKF1") = Ra(0)("KKF1").ToString
            Ra(0)("KKF2") = Ra(0)("KKF2").ToString
            Ra(0)("KKF3") = Ra(0)("KKF3").ToString
            Ra(0)("PF") = Ra(0)("PF").ToString
            Try
                Ra(0)("NF") = Ra(0)("NF").ToString
            Catch ex As Exception
                Ra(0)("NF") = ""
            End Try

            Ra(1)("KKF1") = Ra(1)("KKF1").ToString
            Ra(1)("KKF2") = Ra(1)("KKF2").ToString
            Ra(1)("KKF3") = Ra(1)("KKF3").ToString
            Ra(1)("PF") = Ra(1)("PF").ToString
            Ra(1)("NF") = Ra(1)("NF").ToString

            ' Every field is merged the same way. If one row's value is empty, the other row's
            ' value is taken; equal values are kept. Different values give a marker such as "ERR:
            ' D<>E", which callers receive like any subject code.
            If Ra(0)("KKF1") = "" Then
                KKF1 = Ra(1)("KKF1")
            Else
                If Ra(1)("KKF1") = "" Then
                    KKF1 = Ra(0)("KKF1")
                Else
                    If Ra(0)("KKF1") = Ra(1)("KKF1") Then
                        KKF1 = Ra(1)("KKF1")
                    Else
                        KKF1 = "ERR: " + Ra(0)("KKF1") + "<>" + Ra(1)("KKF1")
                    End If
                End If
            End If

            If Ra(0)("KKF2") = "" Then
                KKF2 = Ra(1)("KKF2")
            Else
                If Ra(1)("KKF2") = "" Then
                    KKF2 = Ra(0)("KKF2")
                Else
                    If Ra(0)("KKF2") = Ra(1)("KKF2") Then
                        KKF2 = Ra(1)("KKF2")
                    Else
                        KKF2 = "ERR: " + Ra(0)("KKF2") + "<>" + Ra(1)("KKF2")
                    End If
                End If
            End If

            If Ra(0)("KKF3") = "" Then
                KKF3 = Ra(1)("KKF3")
            Else
                If Ra(1)("KKF3") = "" Then
                    KKF3 = Ra(0)("KKF3")
                Else
                    If Ra(0)("KKF3") = Ra(1)("KKF3") Then
                        KKF3 = Ra(1)("KKF3")
                    Else
                        KKF3 = "ERR: " + Ra(0)("KKF3") + "<>" + Ra(1)("KKF3")
                    End If
                End If
            End If

            If Ra(0)("NF") = "" Then
                NF = Ra(1)("NF")
            Else
                If Ra(1)("NF") = "" Then
                    NF = Ra(0)("NF")
                Else
                    If Ra(0)("NF") = Ra(1)("NF") Then
                        NF = Ra(1)("NF")
                    Else
                        NF = "ERR: " + Ra(0)("NF") + "<>" + Ra(1)("NF")
                    End If
                End If
            End If

            ' The merged PF becomes the first written subject under the BGVOBW2002 rule.
            If Ra(0)("PF") = "" Then
                PF = Ra(1)("PF")
            Else
                If Ra(1)("PF") = "" Then
                    PF = Ra(0)("PF")
                Else
                    If Ra(0)("PF") = Ra(1)("PF") Then
                        PF = Ra(1)("PF")
                    Else
                        PF = "ERR: " + Ra(0)("PF") + "<>" + Ra(1)("PF")
                    End If
                End If
            End If
        End If
    End Sub

End Class
