' Reads three SBF tables: the absence table LABVER.SBF, the calendar KALENDER.SBF and the
' timetable table SPLANDAT.SBF. For each absence row it writes changes into daily plan XML files
' under GetRoot() & "XML\STP\", with one file per class or teacher code and date. Each row's
' columns are read into local variables; a missing mandatory column marks the row unusable, and a
' school week plus weekday number are turned into a calendar date through the calendar table. The
' rule letter UnterRegel and the absence kind AbwArt decide which plan files change:
' vonUEnachChanges marks the existing hour in the class and absent-teacher plans, and newLineInSTP
' adds rows to the replacement side for the N, F and V rules. A plan file that cannot be read is
' started from MusterSTP.xml through InitMusterSTP. Progress is shown in a ToolStripProgressBar
' and in lbxInfo, and messages go to the InfoProtokoll and FehlerProtokoll logs.
Imports System.IO

Partial Public Class MasterForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole export in one pass on the UI thread: it loads the three SBF tables, then
    ''' walks every LABVER row and applies it to the XML day plans. If any of the three SBF files is
    ''' missing from the \d subfolder of GetMerkerSplan, nothing is read or written and only the
    ''' final list selection runs.
    ''' </summary>
    Private Sub btnGENVertretung_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGENVertretung.Click
        ' Outer handler. Any exception that no inner block catches lands at the bottom, is logged
        ' and ends the run, so rows after the failing one are not processed. Examples are CInt on
        ' a non-numeric AbwStunde, arithmetic on a non-numeric ATag or VTag, or a failed read of
        ' MusterSTP.xml inside a Catch.
        Try

            Dim ds As Data.DataSet 'Kopie LABVER
            Dim dsKalender As Data.DataSet 'Vertretungskalender
            Dim dsSPLANDAT As Data.DataSet 'Kopie Splandat
            ' Set to True when the current record lacks a mandatory column; it is reset at the
            ' start of every record.
            Dim bl As Boolean
            ' Fallback numbers. Both are set to 0 before the loop and never changed, so every
            ' fallback below that uses them yields 0, or the text "0" when assigned to a string.
            Dim ljz, lhzlz As Integer
            ' Per-record text fields, one per LABVER column, plus derived codes. Each is
            ' reassigned for every row before it is used.
            Dim str_SW, str_atag, str_Stunde, str_AbwLehrerKZ, str_LehrerUeber, str_FachKZ, str_SplanDatID, str_vfk, _
                str_Raum, str_vRaum, str_KlassenKz, str_Ende, str_mldArt, str_LehrerVertretung, _
                str_vsw, str_vtag, str_vstunde, str_vlhrkz, str_UnterRegel As String
            ' d and w are declared outside the record loop and set anew for every usable record;
            ' a record whose school week has no calendar row is skipped.
            Dim d, w As Date
            ' Absence reason code. It is 0 when missing or not an integer, and getSplanABWGrund
            ' turns it into text for every note built below.
            Dim iAbwGrund As Integer
            ' alle comes from AbwLehrerMau and goes as text into the last argument of
            ' vonUEnachChanges. dtKL comes from VLehrerMau and goes as text into the last argument
            ' of newLineInSTP. Both fall back to 0 on bad input.
            Dim alle, dtKL As Double

            ' All three source files must exist before anything is read. Without them the loop is
            ' skipped entirely and no plan file is written.
            If System.IO.File.Exists(m_Steuerung.GetMerkerSplan & "\d\LABVER.SBF") And _
                System.IO.File.Exists(m_Steuerung.GetMerkerSplan & "\d\KALENDER.SBF") And _
                System.IO.File.Exists(m_Steuerung.GetMerkerSplan & "\d\SPLANDAT.SBF") Then
                ds = New Data.DataSet
                dsKalender = New Data.DataSet
                dsSPLANDAT = New Data.DataSet
                Try

                    ' popIT yields a DataTable. Copy gives each DataSet a table of its own, so the
                    ' add works even if the returned table already belongs to another DataSet.
                    ds.Tables.Add(popIT("LABVER.SBF").Copy)
                    dsKalender.Tables.Add(popIT("KALENDER.SBF").Copy)
                    dsSPLANDAT.Tables.Add(popIT("SPLANDAT.SBF").Copy)
                    ' Success is added to the list box, and the new entry is selected so it
                    ' scrolls into view.
                    lbxInfo.Items.Add("lesen der Stammdateien erfolgreich.")
                    lbxInfo.SetSelected(lbxInfo.Items.Count - 1, True)
                Catch ex As Exception
                    ' A read failure returns before the form is deactivated or any plan file is
                    ' touched.
                    MessageBox.Show("Fehler beim lesen wichtiger Dateien! Der Vorgang wird abgebrochen.")
                    Exit Sub
                End Try

                ' These two are initialised only here, not per row. Each row overwrites them when
                ' its columns are read, but the SPLANDAT lookup below leaves str_FachKZ unchanged
                ' when that table has no rows.
                str_FachKZ = ""
                str_mldArt = ""
                ljz = 0
                lhzlz = 0

                ' Called with False before the long loop. Application.DoEvents inside the loop
                ' keeps the window repainting while the loop runs.
                Call activateForm(False)
                ToolStripProgressBar1.Value = 0
                ToolStripProgressBar1.Step = 1
                Try
                    ' The maximum is rows minus one because the bar starts at 0 and takes one step
                    ' per row. With 5 rows the maximum is 4, and the fifth step stays at 4 because
                    ' a step past Maximum is clamped. With no rows the value would be -1, which
                    ' the setter rejects, so the Catch uses 10.
                    ToolStripProgressBar1.Maximum = ds.Tables(0).Rows.Count - 1
                Catch ex As Exception
                    ToolStripProgressBar1.Maximum = 10
                End Try

                Dim drw As Data.DataRow
                ' One iteration per absence record. Every path through the body steps the progress
                ' bar once: either at the skip for an unknown school week or at the end of the
                ' iteration.
                For Each drw In ds.Tables(0).Rows
                    ' Fresh DataSets per record. dsKL holds the class plan and dsykl the absent
                    ' teacher's plan, both on date d; dsNLR and dsNLL take the replacement
                    ' teacher's and the class's plan on date w. Creating them here keeps rows of
                    ' one record out of the next.
                    Dim dsKL As New Data.DataSet
                    Dim dsykl As New Data.DataSet
                    Dim dsNLL As New Data.DataSet
                    Dim dsNLR As New Data.DataSet

                    ' Lets the message loop run once per record so the list box and progress bar
                    ' update during long exports.
                    Application.DoEvents()
                    ' bl marks the record unusable. It is set when SW, ATag, AbwStunde,
                    ' AbwLehrerKZ, AbwArt, AbwRaumNr, AbwKlassenKz or UnterRegel is missing, or
                    ' AbwFachKz is missing while SPLANDATID is also empty. All other columns are
                    ' optional and default to empty text or 0.
                    bl = False
                    ' Each column read has its own Try. A column absent from the table makes the
                    ' DataRow indexer throw, and that case is handled like a DBNull value.
                    Try
                        ' Optional. An empty id matters only for the subject lookup further down.
                        If IsDBNull(drw("SPLANDATID")) Then
                            str_SplanDatID = ""
                        Else
                            str_SplanDatID = CStr(drw("SPLANDATID"))
                        End If
                    Catch ex As Exception
                        str_SplanDatID = ""
                    End Try

                    Try
                        alle = 0.0
                        If IsDBNull(drw("AbwLehrerMau")) Then
                            alle = 0.0
                        Else
                            ' The decimal point is swapped for a comma before CDbl, which parses
                            ' with the current culture. Under a comma-decimal culture, "1.5"
                            ' becomes "1,5" and yields 1.5.
                            Dim dtbuf As String = drw("AbwLehrerMau")
                            dtbuf = dtbuf.Replace(".", ",")
                            alle = CDbl(dtbuf)
                        End If
                    Catch ex As Exception
                        alle = 0.0
                        ' A bad value is logged with the record's LABVERId and counts as 0. It
                        ' does not make the record unusable.
                        FehlerProtokoll("AbwLehrerMau ist ungültig! Zeile LABVERId: " & drw("LABVERId"))
                    End Try

                    ' The school week is mandatory because it is the key into the calendar table.
                    Try
                        If IsDBNull(drw("SW")) Then
                            str_SW = ""
                            bl = True
                        Else
                            str_SW = CStr(drw("SW"))
                        End If

                    Catch ex As Exception
                        str_SW = ""
                        bl = True
                    End Try

                    ' Weekday number within the school week. 1 means Monday, because the date
                    ' calculation below adds ATag - 1 days to the Monday.
                    Try
                        If IsDBNull(drw("ATag")) Then
                            str_atag = ""
                            bl = True
                        Else
                            str_atag = CStr(drw("ATag"))
                        End If

                    Catch ex As Exception
                        str_atag = ""
                        bl = True
                    End Try

                    ' Hour of the absence. It is later passed through CInt as the hour for
                    ' vonUEnachChanges, so a non-numeric hour ends the whole run in the outer
                    ' handler.
                    Try
                        If IsDBNull(drw("AbwStunde")) Then
                            bl = True
                            str_Stunde = ""
                        Else
                            str_Stunde = CStr(drw("AbwStunde"))
                        End If
                    Catch ex As Exception
                        bl = True
                        str_Stunde = ""
                    End Try

                    Try
                        If IsDBNull(drw("AbwLehrerKZ")) Then
                            bl = True
                            str_AbwLehrerKZ = ""
                        Else
                            str_AbwLehrerKZ = CStr(drw("AbwLehrerKZ"))
                        End If

                        ' AbwArt (K, L or R) is read inside the same Try as the absent teacher. If
                        ' the teacher read throws, str_mldArt keeps its old value, but bl then
                        ' keeps the record from being used.
                        If IsDBNull(drw("AbwArt")) Then
                            bl = True
                            str_mldArt = ""
                        Else
                            str_mldArt = CStr(drw("AbwArt"))
                        End If

                    Catch ex As Exception
                        bl = True
                        str_AbwLehrerKZ = ""
                    End Try

                    ' Optional. A missing or non-integer reason becomes 0.
                    Try
                        If IsDBNull(drw("AbwGrund")) Then
                            iAbwGrund = 0
                        Else
                            iAbwGrund = CInt(drw("AbwGrund"))
                        End If
                    Catch
                        iAbwGrund = 0
                    End Try

                    ' The absence room is mandatory, although several branches pass it on only as
                    ' an argument.
                    Try
                        If IsDBNull(drw("AbwRaumNr")) Then
                            str_Raum = ""
                            bl = True
                        Else
                            str_Raum = CStr(drw("AbwRaumNr"))
                        End If
                    Catch ex As Exception
                        str_Raum = ""
                        bl = True
                    End Try

                    Try
                        If IsDBNull(drw("AbwKlassenKz")) Then
                            str_KlassenKz = ""
                            bl = True
                        Else
                            str_KlassenKz = CStr(drw("AbwKlassenKz"))
                            ' The class folder is created as soon as the class code is known.
                            ' Later WriteXml calls into XML\STP\<class> then find the directory
                            ' even before any plan file exists there.
                            If Not Directory.Exists(GetRoot() & "XML\STP\" & str_KlassenKz) Then Directory.CreateDirectory(GetRoot() & "XML\STP\" & str_KlassenKz)
                        End If
                    Catch ex As Exception
                        str_KlassenKz = ""
                        bl = True
                    End Try

                    ' The subject comes from AbwFachKz when present. Otherwise it is looked up in
                    ' SPLANDAT by SPLANDATID. The record becomes unusable only when neither source
                    ' exists.
                    Try
                        If IsDBNull(drw("AbwFachKz")) Then
                            If str_SplanDatID = "" Then
                                str_FachKZ = ""
                                bl = True
                            Else
                                ' Linear search. A matching row copies its FachKZ and stops the
                                ' loop. Each non-matching row first writes "Datenfehler", so a
                                ' search without a match ends with "Datenfehler", while a later
                                ' match overwrites it.
                                For Each dr As Data.DataRow In dsSPLANDAT.Tables(0).Rows
                                    'ist richtig egal welches Fach bei Aufsichten ohne FachKZ -_-
                                    If dr("SPLANDATID") = str_SplanDatID Then
                                        str_FachKZ = dr("FachKZ") 'vom Aufsichtslehrer 
                                        Exit For
                                    End If
                                    str_FachKZ = "Datenfehler"
                                Next
                            End If
                        Else
                            ' An explicit AbwFachKz takes priority over the SPLANDAT lookup.
                            str_FachKZ = drw("AbwFachKz")
                        End If
                    Catch ex As Exception
                        str_FachKZ = ""
                        bl = True
                    End Try

                    ' UnterRegel selects the branch further down, so without it nothing can be
                    ' done with the record.
                    Try
                        If IsDBNull(drw("UnterRegel")) Then
                            str_UnterRegel = ""
                            bl = True
                        Else
                            str_UnterRegel = CStr(drw("UnterRegel"))
                        End If
                    Catch ex As Exception
                        str_UnterRegel = ""
                        bl = True
                    End Try

                    ' Parsed the same way as AbwLehrerMau. The result is used only for the rows
                    ' that newLineInSTP adds on the replacement side.
                    Try
                        dtKL = 0.0
                        If IsDBNull(drw("VLehrerMau")) Then
                            dtKL = 0.0
                        Else
                            Dim strlnKl As String = drw("VLehrerMau")
                            strlnKl = strlnKl.Replace(".", ",")
                            dtKL = CDbl(strlnKl)
                        End If

                    Catch ex As Exception
                        dtKL = 0.0
                        FehlerProtokoll("VLehrerMau ist ungültig! Zeile LABVERId: " & drw("LABVERId"))
                    End Try

                    ' The V columns describe the replacement: week, weekday, hour, teacher, room
                    ' and subject. All are optional here. An empty VStunde also means w is not
                    ' recomputed below and stays equal to d.
                    Try
                        If IsDBNull(drw("VSW")) Then
                            str_vsw = ""
                        Else
                            str_vsw = CStr(drw("VSW"))
                        End If
                    Catch ex As Exception
                        str_vsw = ""
                    End Try

                    Try
                        If IsDBNull(drw("VTag")) Then
                            str_vtag = ""
                        Else
                            str_vtag = CStr(drw("VTag"))
                        End If
                    Catch ex As Exception
                        str_vtag = ""
                    End Try

                    Try
                        If IsDBNull(drw("VStunde")) Then
                            str_vstunde = ""
                        Else
                            str_vstunde = CStr(drw("VStunde"))
                        End If
                    Catch ex As Exception
                        str_vstunde = ""
                    End Try

                    Try
                        If IsDBNull(drw("VLehrerKZ")) Then
                            str_vlhrkz = ""
                        Else
                            str_vlhrkz = CStr(drw("VLehrerKZ"))
                        End If
                    Catch ex As Exception
                        str_vlhrkz = ""
                    End Try

                    Try
                        If IsDBNull(drw("VRaumNr")) Then
                            str_vRaum = ""
                        Else
                            str_vRaum = CStr(drw("VRaumNr"))
                        End If
                    Catch ex As Exception
                        str_vRaum = ""
                    End Try

                    Try
                        If IsDBNull(drw("VFachKZ")) Then
                            str_vfk = ""
                        Else
                            str_vfk = CStr(drw("VFachKZ"))
                        End If
                    Catch ex As Exception
                        str_vfk = ""
                    End Try

                    ' Unusable records skip the date lookup and all file writes, and only produce
                    ' the message in the Else part.
                    If bl = False Then 'abfrage ob die Daten verwertbar sind

                        'Datum anhand der SW aus dem Kalender ermitteln
                        d = Nothing
                        ' The date comes from week and weekday. The first calendar row with this
                        ' SW supplies DatumBeginn, which is moved back to its Monday and then
                        ' advanced by ATag - 1 days. Example: a DatumBeginn on a Thursday goes
                        ' back three days to Monday, and ATag 3 then gives the Wednesday of that
                        ' week.
                        For Each drwkalender As Data.DataRow In dsKalender.Tables(0).Rows
                            If drwkalender("SW") = str_SW Then
                                d = drwkalender("DatumBeginn") ' je nach WTag das Datum anpassen
                                If d.DayOfWeek = DayOfWeek.Monday Then 'Montag
                                    ' str_atag - 1 converts the text to a number first, so a
                                    ' non-numeric ATag throws here and ends the run in the outer
                                    ' handler.
                                    d = d.AddDays(CInt(str_atag - 1))
                                    Exit For
                                Else
                                    ' At most six one-day steps, because any weekday reaches the
                                    ' previous Monday within a week.
                                    Do Until d.DayOfWeek = DayOfWeek.Monday
                                        d = d.AddDays(-1)
                                    Loop
                                    d = d.AddDays(CInt(str_atag - 1))
                                    Exit For
                                End If
                            End If
                        Next

                        ' If no calendar row matches the week, d keeps the Date default, and this
                        ' test detects it. The record is then skipped. The progress step happens
                        ' here because Continue For bypasses the step at the end of the loop.
                        If d = Nothing Then
                            InfoProtokoll("Fehler: In der Tabelle Kalender für Schulwoche: " & str_SW & " keine Entsprechung gefunden.")
                            ToolStripProgressBar1.PerformStep()
                            Continue For
                        End If
                        ' The replacement date w uses the school week VSW, or the absence's week
                        ' (str_SW) when VSW is empty, with VTag as the weekday. w is only recomputed
                        ' when VStunde is filled in. Otherwise it is the absence date d.
                        w = d
                        If str_vstunde <> "" Then

                            ' The replacement week falls back to the absence week when VSW is
                            ' empty. If no calendar row matches, w keeps the absence date d. VTag
                            ' is converted like ATag, so a non-numeric VTag ends the run.
                            For Each drwkalender As Data.DataRow In dsKalender.Tables(0).Rows
                                If drwkalender("SW") = If(str_vsw = "", str_SW, str_vsw) Then
                                    w = drwkalender("DatumBeginn") ' je nach WTag das Datum anpassen
                                    If w.DayOfWeek = DayOfWeek.Monday Then 'Montag
                                        w = w.AddDays(CInt(str_vtag - 1))
                                        Exit For
                                    Else
                                        Do Until w.DayOfWeek = DayOfWeek.Monday
                                            w = w.AddDays(-1)
                                        Loop
                                        w = w.AddDays(CInt(str_vtag - 1))
                                        Exit For
                                    End If
                                End If
                            Next

                        End If

                        ' str_LehrerUeber holds the absent teacher's code and str_Ende the class
                        ' code. They are passed as the identity to InitMusterSTP and as companion
                        ' codes to vonUEnachChanges and newLineInSTP.
                        Try
                            str_LehrerUeber = str_AbwLehrerKZ
                        Catch ex As Exception
                            str_LehrerUeber = lhzlz
                        End Try
                        Try
                            str_Ende = str_KlassenKz
                        Catch ex As Exception
                            str_Ende = ljz
                        End Try

                        ' Class plan for date d, stored as XML\STP\<class>\<class> <short
                        ' date>.xml under GetRoot(). The short date uses the current culture, so
                        ' file names follow its format. If the file cannot be read, the
                        ' MusterSTP.xml template next to the executable is loaded and stamped by
                        ' InitMusterSTP with the class and date.
                        Try
                            dsKL.ReadXml(GetRoot() & "XML\STP\" & str_KlassenKz & "\" & str_KlassenKz & " " & d.ToShortDateString & ".xml")
                        Catch ex As Exception
                            dsKL.ReadXml(Application.StartupPath & "\MusterSTP.xml")
                            InitMusterSTP(dsKL, str_Ende, str_KlassenKz, d)
                        End Try
                        ' Same for the absent teacher's plan on d, in the folder named after the
                        ' teacher code.
                        Try
                            dsykl.ReadXml(GetRoot() & "XML\STP\" & str_AbwLehrerKZ & "\" & str_AbwLehrerKZ & " " & d.ToShortDateString & ".xml")
                        Catch ex As Exception
                            dsykl.ReadXml(Application.StartupPath & "\MusterSTP.xml")
                            InitMusterSTP(dsykl, str_LehrerUeber, str_AbwLehrerKZ, d)
                        End Try

                        ' Two-level dispatch: UnterRegel chooses the kind of change (U, N, A, F,
                        ' V, R) and AbwArt the kind of absence (K, L, R). Both are compared in
                        ' upper case. Combinations without their own branch only log a message and
                        ' write nothing.
                        Select Case str_UnterRegel.ToUpper
                            Case "U"
                                Select Case str_mldArt.ToUpper
                                    Case "K"
                                        ' U: both plans get an "unge" entry at hour AbwStunde. The
                                        ' counterpart is the teacher in the class plan and the
                                        ' class in the teacher plan. The note starts with four
                                        ' blank §-separated fields, giving it the same five-field
                                        ' shape as the notes built in the other branches.
                                        dsKL = vonUEnachChanges(dsKL, CInt(str_Stunde), str_AbwLehrerKZ, str_FachKZ, "unge", " § § § §nichtbearbeiteter Vorgang von SPlan. " & getSplanABWGrund(iAbwGrund), "", "", "", "", "", "", "")
                                        dsykl = vonUEnachChanges(dsykl, CInt(str_Stunde), str_KlassenKz, str_FachKZ, "unge", " § § § §nichtbearbeiteter Vorgang von SPlan. " & getSplanABWGrund(iAbwGrund), "", "", "", "", "", "", "")
                                        Try
                                            ' Each write overwrites the day file. A failure is
                                            ' logged with a numbered tag, and the next file and
                                            ' the next record are still processed.
                                            dsKL.WriteXml(GetRoot() & "XML\STP\" & str_KlassenKz & "\" & str_KlassenKz & " " & d.ToShortDateString & ".xml")
                                            lbxInfo.Items.Add(str_KlassenKz & " " & d.ToShortDateString & " STP-geschrieben")
                                            InfoProtokoll(str_KlassenKz & " " & d.ToShortDateString & " STP-geschrieben")
                                        Catch ex As Exception
                                            ' The numbers in these log texts tell which of the
                                            ' write attempts failed.
                                            FehlerProtokoll("class Basis sub btnGENVertretung 1:" & vbCrLf & ex.Message)
                                        End Try

                                        Try
                                            dsykl.WriteXml(GetRoot() & "XML\STP\" & str_AbwLehrerKZ & "\" & str_AbwLehrerKZ & " " & d.ToShortDateString & ".xml")
                                            lbxInfo.Items.Add(str_AbwLehrerKZ & " " & d.ToShortDateString & " STP-geschrieben")
                                            lbxInfo.SetSelected(lbxInfo.Items.Count - 1, True)
                                            InfoProtokoll(str_AbwLehrerKZ & " " & d.ToShortDateString & " STP-geschrieben")
                                        Catch ex As Exception
                                            FehlerProtokoll("class Basis sub btnGENVertretung 2:" & vbCrLf & ex.Message)
                                        End Try
                                    ' Same two calls as K in the other order. The two datasets are
                                    ' independent, so the files written are the same.
                                    Case "L"
                                        dsykl = vonUEnachChanges(dsykl, CInt(str_Stunde), str_KlassenKz, str_FachKZ, "unge", " § § § §nichtbearbeiteter Vorgang von SPlan. " & getSplanABWGrund(iAbwGrund), "", "", "", "", "", "", "")
                                        dsKL = vonUEnachChanges(dsKL, CInt(str_Stunde), str_AbwLehrerKZ, str_FachKZ, "unge", " § § § §nichtbearbeiteter Vorgang von SPlan. " & getSplanABWGrund(iAbwGrund), "", "", "", "", "", "", "")
                                        Try
                                            dsKL.WriteXml(GetRoot() & "XML\STP\" & str_KlassenKz & "\" & str_KlassenKz & " " & d.ToShortDateString & ".xml")
                                            lbxInfo.Items.Add(str_KlassenKz & " " & d.ToShortDateString & " STP-geschrieben")
                                            InfoProtokoll(str_KlassenKz & " " & d.ToShortDateString & " STP-geschrieben")
                                        Catch ex As Exception
                                            FehlerProtokoll("class Basis sub btnGENVertretung 3:" & vbCrLf & ex.Message)
                                        End Try
                                        Try
                                            dsykl.WriteXml(GetRoot() & "XML\STP\" & str_AbwLehrerKZ & "\" & str_AbwLehrerKZ & " " & d.ToShortDateString & ".xml")
                                            lbxInfo.Items.Add(str_AbwLehrerKZ & " " & d.ToShortDateString & " STP-geschrieben")
                                            lbxInfo.SetSelected(lbxInfo.Items.Count - 1, True)
                                            InfoProtokoll(str_AbwLehrerKZ & " " & d.ToShortDateString & " STP-geschrieben")
                                        Catch ex As Exception
                                            FehlerProtokoll("class Basis sub btnGENVertretung 4:" & vbCrLf & ex.Message)
                                        End Try
                                    ' Room changes under U are only logged, and no file is
                                    ' written.
                                    Case "R"
                                        FehlerProtokoll("Der Raum hat sich geändert...(Änderungen werden nicht festgehalten, da nichts implementiert...)")
                                    Case Else
                                        ' The message lists both day files, relative to the plan
                                        ' root, so they can be checked by hand.
                                        FehlerProtokoll("nicht interpretierbare Anweisung...(Änderungen werden nicht festgehalten)" + vbCrLf + "Prüfen Sie Files unter diesem Pfad: " + vbCrLf + "XML\STP\" & str_KlassenKz & "\" & str_KlassenKz & " " & d.ToShortDateString & ".xml" + vbCrLf + _
                                            "XML\STP\" & str_AbwLehrerKZ & "\" & str_AbwLehrerKZ & " " & d.ToShortDateString & ".xml")
                                End Select
                            Case "N"
                                '*************************************************************************************************************
                                'Neulehrer: der Lehrer in Klammern wird mit den Daten aus LABVER in seine STP eingetragen,
                                '           Auf der Klasse wird der Eintrag geändert.
                                '*************************************************************************************************************
                                Try
                                    ' The replacement teacher's code serves both as counterpart
                                    ' and as identity on the replacement side.
                                    str_LehrerVertretung = str_vlhrkz
                                Catch ex As Exception
                                    str_LehrerVertretung = lhzlz
                                    FehlerProtokoll("class Basis sub btnGENVertretung 5:Das LehrerKZ: " & str_vlhrkz & " ist nicht in der Datenbank." & vbCrLf & ex.Message)
                                End Try
                                Try
                                    str_Ende = str_KlassenKz
                                Catch ex As Exception
                                    str_Ende = ljz
                                    FehlerProtokoll("class Basis sub btnGENVertretung 6:Das KlassenKZ: " & str_KlassenKz & " ist nicht in der Datenbank." & vbCrLf & ex.Message)
                                End Try
                                ' Under N, the same actions run for K, L and R absences.
                                Select Case str_mldArt.ToUpper
                                    Case "K", "L", "R"
                                        ' N: both plans on date d get a "verl" entry at hour
                                        ' AbwStunde whose note points to the new slot: VStunde §
                                        ' date w § replacement teacher § its identity § reason.
                                        ' With VStunde 5 and replacement teacher AB, the note is
                                        ' "5§", then w as text, then "§AB§AB§" and the reason
                                        ' text.
                                        dsKL = vonUEnachChanges(dsKL, CInt(str_Stunde), str_AbwLehrerKZ, str_FachKZ, "verl", str_vstunde & "§" & CStr(w) & "§" & str_vlhrkz & "§" & str_LehrerVertretung & "§" & getSplanABWGrund(iAbwGrund), str_Raum, str_AbwLehrerKZ, str_LehrerUeber, "", "fehler", "", CStr(alle))
                                        dsykl = vonUEnachChanges(dsykl, CInt(str_Stunde), str_KlassenKz, str_FachKZ, "verl", str_vstunde & "§" & CStr(w) & "§" & str_vlhrkz & "§" & str_LehrerVertretung & "§" & getSplanABWGrund(iAbwGrund), str_Raum, str_KlassenKz, str_Ende, "", "fehler", "", CStr(alle))
                                        Try
                                            ' The class file for d must be written before dsNLL
                                            ' reads the class file for w below. When w equals d
                                            ' they are the same file, and the new row is then
                                            ' added on top of the "verl" entry instead of being
                                            ' overwritten by a later write.
                                            dsKL.WriteXml(GetRoot() & "XML\STP\" & str_KlassenKz & "\" & str_KlassenKz & " " & d.ToShortDateString & ".xml")
                                            lbxInfo.Items.Add(str_KlassenKz & " " & d.ToShortDateString & " STP-geschrieben")
                                            InfoProtokoll(str_KlassenKz & " " & d.ToShortDateString & " STP-geschrieben")
                                        Catch ex As Exception
                                            FehlerProtokoll("class Basis sub btnGENVertretung 7:" & vbCrLf & ex.Message)
                                        End Try
                                        Try
                                            dsykl.WriteXml(GetRoot() & "XML\STP\" & str_AbwLehrerKZ & "\" & str_AbwLehrerKZ & " " & d.ToShortDateString & ".xml")
                                            lbxInfo.Items.Add(str_AbwLehrerKZ & " " & d.ToShortDateString & " STP-geschrieben")
                                            lbxInfo.SetSelected(lbxInfo.Items.Count - 1, True)
                                            InfoProtokoll(str_AbwLehrerKZ & " " & d.ToShortDateString & " STP-geschrieben")
                                        Catch ex As Exception
                                            FehlerProtokoll("class Basis sub btnGENVertretung 8:" & vbCrLf & ex.Message)
                                        End Try
                                        'Vertreter
                                        Try
                                            ' Replacement teacher's plan on date w, read from disk
                                            ' or created from the template with that teacher as
                                            ' identity.
                                            dsNLR.ReadXml(GetRoot() & "XML\STP\" & str_vlhrkz & "\" & str_vlhrkz & " " & w.ToShortDateString & ".xml")
                                        Catch ex As Exception
                                            dsNLR.ReadXml(Application.StartupPath & "\MusterSTP.xml")
                                            InitMusterSTP(dsNLR, str_LehrerVertretung, str_vlhrkz, w)
                                        End Try
                                        ' The new row points back to the origin: AbwStunde § date
                                        ' d § absent teacher § its code § reason. It carries the
                                        ' replacement room, the class as counterpart and the
                                        ' replacement subject, with VStunde and dtKL in the last
                                        ' two arguments.
                                        dsNLR = newLineInSTP(dsNLR, "Unterrichtseinheit", "verl", str_Stunde & "§" & CStr(d) & "§" & str_AbwLehrerKZ & "§" & str_LehrerUeber & "§" & getSplanABWGrund(iAbwGrund), str_vRaum, str_KlassenKz, str_Ende, str_vfk, "Fehler", str_vstunde, CStr(dtKL))
                                        Try
                                            dsNLR.WriteXml(GetRoot() & "XML\STP\" & str_vlhrkz & "\" & str_vlhrkz & " " & w.ToShortDateString & ".xml")
                                            lbxInfo.Items.Add(str_vlhrkz & " " & w.ToShortDateString & " STP-geschrieben")
                                            lbxInfo.SetSelected(lbxInfo.Items.Count - 1, True)
                                            InfoProtokoll(str_vlhrkz & " " & w.ToShortDateString & " STP-geschrieben")
                                        Catch ex As Exception
                                            FehlerProtokoll("class Basis sub btnGENVertretung 9:" & vbCrLf & ex.Message)
                                        End Try

                                        ' Class plan on date w, read fresh from disk after the
                                        ' class write for d above.
                                        Try
                                            dsNLL.ReadXml(GetRoot() & "XML\STP\" & str_KlassenKz & "\" & str_KlassenKz & " " & w.ToShortDateString & ".xml")
                                        Catch ex As Exception
                                            dsNLL.ReadXml(Application.StartupPath & "\MusterSTP.xml")
                                            InitMusterSTP(dsNLL, str_Ende, str_KlassenKz, w)
                                        End Try
                                        ' Mirror row for the class, with the replacement teacher
                                        ' as counterpart.
                                        dsNLL = newLineInSTP(dsNLL, "Unterrichtseinheit", "verl", str_Stunde & "§" & CStr(d) & "§" & str_AbwLehrerKZ & "§" & str_LehrerUeber & "§" & getSplanABWGrund(iAbwGrund), str_vRaum, str_vlhrkz, str_LehrerVertretung, str_vfk, "Fehler", str_vstunde, CStr(dtKL))
                                        Try
                                            dsNLL.WriteXml(GetRoot() & "XML\STP\" & str_KlassenKz & "\" & str_KlassenKz & " " & w.ToShortDateString & ".xml")
                                            lbxInfo.Items.Add(str_KlassenKz & " " & w.ToShortDateString & " STP-geschrieben")
                                            lbxInfo.SetSelected(lbxInfo.Items.Count - 1, True)
                                            InfoProtokoll(str_KlassenKz & " " & w.ToShortDateString & " STP-geschrieben")
                                        Catch ex As Exception
                                            FehlerProtokoll("class Basis sub btnGENVertretung 10:" & vbCrLf & ex.Message)
                                        End Try
                                    Case Else
                                        FehlerProtokoll("nicht interpretierbare Anweisung...(Änderungen werden nicht festgehalten)" + vbCrLf + "Prüfen Sie Files unter diesem Pfad: " + vbCrLf + "XML\STP\" & str_KlassenKz & "\" & str_KlassenKz & " " & d.ToShortDateString & ".xml" + vbCrLf + _
                                            "XML\STP\" & str_AbwLehrerKZ & "\" & str_AbwLehrerKZ & " " & d.ToShortDateString & ".xml")
                                End Select
                            Case "A"
                                '*************************************************************************************************************
                                'Aufsicht: ein Lehrer hat Aufsichtspflichten, welche wegfallen, d. h. bei AbwLehrer wird der Name des Lehrers 
                                '          eingetragen und die KZ "A".
                                '          Die Vorgänge des aufsichtshabenden Lehrers werden als entfallen eingetragen.
                                '*************************************************************************************************************
                                Select Case str_mldArt.ToUpper
                                    ' A with K: both plans on d get an "entf" entry whose note
                                    ' repeats the original slot (AbwStunde § d § absent teacher §
                                    ' code § reason). No replacement-side file is touched.
                                    Case "K"
                                        dsKL = vonUEnachChanges(dsKL, CInt(str_Stunde), str_AbwLehrerKZ, str_FachKZ, "entf", str_Stunde & "§" & CStr(d) & "§" & str_AbwLehrerKZ & "§" & str_LehrerUeber & "§" & getSplanABWGrund(iAbwGrund), str_Raum, str_AbwLehrerKZ, str_LehrerUeber, "", "", "", CStr(alle))
                                        dsykl = vonUEnachChanges(dsykl, CInt(str_Stunde), str_KlassenKz, str_FachKZ, "entf", str_Stunde & "§" & CStr(d) & "§" & str_AbwLehrerKZ & "§" & str_LehrerUeber & "§" & getSplanABWGrund(iAbwGrund), str_Raum, str_KlassenKz, str_Ende, "", "", "", CStr(alle))
                                        Try
                                            dsKL.WriteXml(GetRoot() & "XML\STP\" & str_KlassenKz & "\" & str_KlassenKz & " " & d.ToShortDateString & ".xml")
                                            lbxInfo.Items.Add(str_KlassenKz & " " & d.ToShortDateString & " STP-geschrieben")
                                            InfoProtokoll(str_KlassenKz & " " & d.ToShortDateString & " STP-geschrieben")
                                        Catch ex As Exception
                                            FehlerProtokoll("class Basis sub btnGENVertretung 11:" & vbCrLf & ex.Message)
                                        End Try
                                        Try
                                            dsykl.WriteXml(GetRoot() & "XML\STP\" & str_AbwLehrerKZ & "\" & str_AbwLehrerKZ & " " & d.ToShortDateString & ".xml")
                                            lbxInfo.Items.Add(str_AbwLehrerKZ & " " & d.ToShortDateString & " STP-geschrieben")
                                            lbxInfo.SetSelected(lbxInfo.Items.Count - 1, True)
                                            InfoProtokoll(str_AbwLehrerKZ & " " & d.ToShortDateString & " STP-geschrieben")
                                        Catch ex As Exception
                                            FehlerProtokoll("class Basis sub btnGENVertretung 12:" & vbCrLf & ex.Message)
                                        End Try
                                    ' Same calls as K in the other order. Here the class write is
                                    ' listed in lbxInfo but not passed to InfoProtokoll.
                                    Case "L"
                                        dsykl = vonUEnachChanges(dsykl, CInt(str_Stunde), str_KlassenKz, str_FachKZ, "entf", str_Stunde & "§" & CStr(d) & "§" & str_AbwLehrerKZ & "§" & str_LehrerUeber & "§" & getSplanABWGrund(iAbwGrund), str_Raum, str_KlassenKz, str_Ende, "", "", "", CStr(alle))
                                        dsKL = vonUEnachChanges(dsKL, CInt(str_Stunde), str_AbwLehrerKZ, str_FachKZ, "entf", str_Stunde & "§" & CStr(d) & "§" & str_AbwLehrerKZ & "§" & str_LehrerUeber & "§" & getSplanABWGrund(iAbwGrund), str_Raum, str_AbwLehrerKZ, str_LehrerUeber, "", "", "", CStr(alle))
                                        Try
                                            dsKL.WriteXml(GetRoot() & "XML\STP\" & str_KlassenKz & "\" & str_KlassenKz & " " & d.ToShortDateString & ".xml")
                                            lbxInfo.Items.Add(str_KlassenKz & " " & d.ToShortDateString & " STP-geschrieben")
                                        Catch ex As Exception
                                            FehlerProtokoll("class Basis sub btnGENVertretung 13:" & vbCrLf & ex.Message)
                                        End Try
                                        Try
                                            dsykl.WriteXml(GetRoot() & "XML\STP\" & str_AbwLehrerKZ & "\" & str_AbwLehrerKZ & " " & d.ToShortDateString & ".xml")
                                            lbxInfo.Items.Add(str_AbwLehrerKZ & " " & d.ToShortDateString & " STP-geschrieben")
                                            lbxInfo.SetSelected(lbxInfo.Items.Count - 1, True)
                                            InfoProtokoll(str_AbwLehrerKZ & " " & d.ToShortDateString & " STP-geschrieben")
                                        Catch ex As Exception
                                            FehlerProtokoll("class Basis sub btnGENVertretung 14:" & vbCrLf & ex.Message)
                                        End Try
                                    ' Only logged; no file changes.
                                    Case "R"
                                        FehlerProtokoll("Der Raum hat sich geändert...(Änderungen werden nicht festgehalten)")
                                    Case Else
                                        FehlerProtokoll("nicht interpretierbare Anweisung...(Änderungen werden nicht festgehalten)" + vbCrLf + "Prüfen Sie Files unter diesem Pfad: " + vbCrLf + "XML\STP\" & str_KlassenKz & "\" & str_KlassenKz & " " & d.ToShortDateString & ".xml" + vbCrLf + _
                                        "XML\STP\" & str_AbwLehrerKZ & "\" & str_AbwLehrerKZ & " " & d.ToShortDateString & ".xml")
                                End Select
                            Case "F"
                                '*************************************************************************************************************
                                'Aufsichtsverlegung: die Aufsicht wird in der STP eines anderen Lehrers eingetragen.
                                '*************************************************************************************************************
                                Select Case str_mldArt.ToUpper
                                    ' Only teacher absences are handled under F; K and R go to the
                                    ' Case Else.
                                    Case "L"
                                        Dim iVLehrer As Integer
                                        Try
                                            ' The teacher code is converted to an integer for the
                                            ' identity field. A non-numeric code logs a message
                                            ' and uses lhzlz, which is 0.
                                            iVLehrer = CInt(str_vlhrkz)
                                        Catch ex As Exception
                                            iVLehrer = lhzlz
                                            FehlerProtokoll("Das LehrerKZ: " & str_vlhrkz & " ist nicht in der Datenbank.")
                                        End Try
                                        ' The absent teacher's plan gets an "aufs" entry whose
                                        ' note names the replacement teacher and that integer.
                                        ' Unlike the A and N calls, the argument that elsewhere
                                        ' repeats the counterpart code is passed empty.
                                        dsykl = vonUEnachChanges(dsykl, CInt(str_Stunde), str_KlassenKz, str_FachKZ, "aufs", str_Stunde & "§" & CStr(d) & "§" & str_vlhrkz & "§" & CStr(iVLehrer) & "§" & getSplanABWGrund(iAbwGrund), str_Raum, "", str_Ende, "", "", "", CStr(alle))
                                        Try
                                            dsykl.WriteXml(GetRoot() & "XML\STP\" & str_AbwLehrerKZ & "\" & str_AbwLehrerKZ & " " & d.ToShortDateString & ".xml")
                                            lbxInfo.Items.Add(str_AbwLehrerKZ & " " & d.ToShortDateString & " STP-geschrieben")
                                            InfoProtokoll(str_AbwLehrerKZ & " " & d.ToShortDateString & " STP-geschrieben")
                                        Catch ex As Exception
                                            FehlerProtokoll("Die Klasse gibt es nicht." & str_KlassenKz & ex.Message)
                                        End Try
                                        ' The class plan on d is changed twice in memory, first
                                        ' marked "aufs" and then given a new row naming the
                                        ' replacement teacher, before a single write stores both
                                        ' changes.
                                        dsKL = vonUEnachChanges(dsKL, CInt(str_Stunde), str_AbwLehrerKZ, str_FachKZ, "aufs", str_Stunde & "§" & CStr(d) & "§" & str_vlhrkz & "§" & CStr(iVLehrer) & "§" & getSplanABWGrund(iAbwGrund), str_Raum, "", "", "", "", "", CStr(alle))
                                        dsKL = newLineInSTP(dsKL, "Unterrichtseinheit", "aufs", str_Stunde & "§" & CStr(d) & "§" & str_AbwLehrerKZ & "§" & str_LehrerUeber & "§" & getSplanABWGrund(iAbwGrund), str_vRaum, str_vlhrkz, CStr(iVLehrer), str_FachKZ, "Fehler", str_vstunde, CStr(dtKL))
                                        Try
                                            dsKL.WriteXml(GetRoot() & "XML\STP\" & str_KlassenKz & "\" & str_KlassenKz & " " & d.ToShortDateString & ".xml")
                                            lbxInfo.Items.Add(str_KlassenKz & " " & d.ToShortDateString & " STP-geschrieben")
                                            InfoProtokoll(str_KlassenKz & " " & d.ToShortDateString & " STP-geschrieben")
                                        Catch ex As Exception
                                            FehlerProtokoll("Die Klasse gibt es nicht" & str_KlassenKz & ex.Message)
                                        End Try
                                        ' Replacement teacher's plan on w, created from the
                                        ' template with the integer code as identity when no file
                                        ' can be read.
                                        Try
                                            dsNLR.ReadXml(GetRoot() & "XML\STP\" & str_vlhrkz & "\" & str_vlhrkz & " " & w.ToShortDateString & ".xml")
                                        Catch ex As Exception
                                            dsNLR.ReadXml(Application.StartupPath & "\MusterSTP.xml")
                                            InitMusterSTP(dsNLR, CStr(iVLehrer), str_vlhrkz, w)
                                        End Try
                                        newLineInSTP(dsNLR, "Unterrichtseinheit", "aufs", str_Stunde & "§" & CStr(d) & "§" & str_AbwLehrerKZ & "§" & str_LehrerUeber & "§" & getSplanABWGrund(iAbwGrund), str_vRaum, str_KlassenKz, str_Ende, str_FachKZ, "Fehler", str_vstunde, CStr(dtKL))
                                        Try
                                            dsNLR.WriteXml(GetRoot() & "XML\STP\" & str_vlhrkz & "\" & str_vlhrkz & " " & w.ToShortDateString & ".xml")
                                            lbxInfo.Items.Add(str_vlhrkz & " " & w.ToShortDateString & " STP-geschrieben")
                                            InfoProtokoll(str_vlhrkz & " " & w.ToShortDateString & " STP-geschrieben")
                                            lbxInfo.SetSelected(lbxInfo.Items.Count - 1, True)
                                        Catch ex As Exception
                                            FehlerProtokoll("dsneulehrer wird nicht gespeichert.für Aufsicht." & ex.Message)
                                        End Try
                                    Case Else
                                        FehlerProtokoll("nicht interpretierbare Anweisung...(Änderungen werden nicht festgehalten)" + vbCrLf + "Prüfen Sie Files unter diesem Pfad: " + vbCrLf + "XML\STP\" & str_KlassenKz & "\" & str_KlassenKz & " " & d.ToShortDateString & ".xml" + vbCrLf + _
                                        "XML\STP\" & str_AbwLehrerKZ & "\" & str_AbwLehrerKZ & " " & d.ToShortDateString & ".xml")
                                End Select
                            ' V: a lesson taken over by another teacher. Only teacher absences (L)
                            ' are handled.
                            Case "V"
                                Select Case str_mldArt.ToUpper
                                    Case "L"
                                        Dim iVLehrer As Integer
                                        ' Same integer conversion as under F, with 0 as the
                                        ' fallback.
                                        Try
                                            iVLehrer = CInt(str_vlhrkz)
                                        Catch ex As Exception
                                            iVLehrer = lhzlz
                                            FehlerProtokoll("Das LehrerKZ: " & str_vlhrkz & " ist nicht in der Datenbank.")
                                        End Try
                                        Try
                                            str_Ende = str_KlassenKz
                                        Catch ex As Exception
                                            str_Ende = ljz
                                        End Try
                                        ' The absent teacher's plan on d gets a "vert" entry
                                        ' pointing to the new slot: VStunde § date w § replacement
                                        ' teacher § integer form § reason.
                                        dsykl = vonUEnachChanges(dsykl, CInt(str_Stunde), str_KlassenKz, str_FachKZ, "vert", str_vstunde & "§" & CStr(w) & "§" & str_vlhrkz & "§" & CStr(iVLehrer) & "§" & getSplanABWGrund(iAbwGrund), str_Raum, str_KlassenKz, str_Ende, str_FachKZ, "Fehler", "", CStr(alle))
                                        ' A failure here is logged, and the remaining LABVER rows
                                        ' are still processed.
                                        Try
                                            dsykl.WriteXml(GetRoot() & "XML\STP\" & str_AbwLehrerKZ & "\" & str_AbwLehrerKZ & " " & d.ToShortDateString & ".xml")
                                        Catch ex As Exception
                                            FehlerProtokoll("class Basis sub btnGENVertretung 19:" & vbCrLf & ex.Message)
                                        End Try
                                        Try
                                            dsNLR.ReadXml(GetRoot() & "XML\STP\" & str_vlhrkz & "\" & str_vlhrkz & " " & w.ToShortDateString & ".xml")
                                        Catch ex As Exception
                                            dsNLR.ReadXml(Application.StartupPath & "\MusterSTP.xml")
                                            InitMusterSTP(dsNLR, CStr(iVLehrer), str_vlhrkz, w)
                                        End Try
                                        ' Row in the replacement teacher's plan pointing back to
                                        ' the original slot, with the class as counterpart and the
                                        ' absence room.
                                        dsNLR = newLineInSTP(dsNLR, "Unterrichtseinheit", "vert", str_Stunde & "§" & CStr(d) & "§" & str_AbwLehrerKZ & "§" & str_LehrerUeber & "§" & getSplanABWGrund(iAbwGrund), str_Raum, str_KlassenKz, str_Ende, str_FachKZ, "Fehler", str_vstunde, CStr(dtKL))
                                        Try
                                            dsNLR.WriteXml(GetRoot() & "XML\STP\" & str_vlhrkz & "\" & str_vlhrkz & " " & w.ToShortDateString & ".xml")
                                            lbxInfo.Items.Add(str_vlhrkz & " " & w.ToShortDateString & " STP-geschrieben")
                                            InfoProtokoll(str_vlhrkz & " " & w.ToShortDateString & " STP-geschrieben")
                                        Catch ex As Exception
                                            FehlerProtokoll("class Basis sub btnGENVertretung 15:" & vbCrLf & ex.Message)
                                        End Try

                                        ' The class plan on d is changed after the teacher files.
                                        ' Its write must come before the dsNLL read below, so that
                                        ' a w equal to d builds on it.
                                        dsKL = vonUEnachChanges(dsKL, CInt(str_Stunde), str_AbwLehrerKZ, str_FachKZ, "vert", str_vstunde & "§" & CStr(w) & "§" & str_vlhrkz & "§" & CStr(iVLehrer) & "§" & getSplanABWGrund(iAbwGrund), str_Raum, str_AbwLehrerKZ, str_LehrerUeber, str_FachKZ, "", str_Stunde, CStr(alle))

                                        Try
                                            dsKL.WriteXml(GetRoot() & "XML\STP\" & str_KlassenKz & "\" & str_KlassenKz & " " & d.ToShortDateString & ".xml")
                                            lbxInfo.Items.Add(str_KlassenKz & " " & d.ToShortDateString & " STP-geschrieben")
                                            lbxInfo.SetSelected(lbxInfo.Items.Count - 1, True)
                                            InfoProtokoll(str_KlassenKz & " " & d.ToShortDateString & " STP-geschrieben")
                                        Catch ex As Exception
                                            FehlerProtokoll("class Basis sub btnGENVertretung 16:" & vbCrLf & ex.Message)
                                        End Try

                                        ' Class plan on w, read again after the write above.
                                        Try
                                            dsNLL.ReadXml(GetRoot() & "XML\STP\" & str_KlassenKz & "\" & str_KlassenKz & " " & w.ToShortDateString & ".xml")
                                        Catch ex As Exception
                                            dsNLL.ReadXml(Application.StartupPath & "\MusterSTP.xml")
                                            InitMusterSTP(dsNLL, str_Ende, str_KlassenKz, w)
                                        End Try
                                        ' Mirror row for the class, with the replacement teacher
                                        ' and its integer code as counterpart.
                                        dsNLL = newLineInSTP(dsNLL, "Unterrichtseinheit", "vert", str_Stunde & "§" & CStr(d) & "§" & str_AbwLehrerKZ & "§" & str_LehrerUeber & "§" & getSplanABWGrund(iAbwGrund), str_Raum, str_vlhrkz, CStr(iVLehrer), str_FachKZ, "Fehler", str_vstunde, CStr(dtKL))
                                        Try
                                            dsNLL.WriteXml(GetRoot() & "XML\STP\" & str_KlassenKz & "\" & str_KlassenKz & " " & w.ToShortDateString & ".xml")
                                            lbxInfo.Items.Add(str_KlassenKz & " " & w.ToShortDateString & " STP-geschrieben")
                                            lbxInfo.SetSelected(lbxInfo.Items.Count - 1, True)
                                            InfoProtokoll(str_KlassenKz & " " & w.ToShortDateString & " STP-geschrieben")
                                        Catch ex As Exception
                                            FehlerProtokoll("class Basis sub btnGENVertretung 17:" & vbCrLf & ex.Message)
                                        End Try
                                    Case Else
                                        FehlerProtokoll("class Basis sub btnGENVertretung 18 nicht interpretierbare Anweisung...(Änderungen werden nicht festgehalten)" + vbCrLf + "Prüfen Sie Files unter diesem Pfad: " + vbCrLf + "XML\STP\" & str_KlassenKz & "\" & str_KlassenKz & " " & d.ToShortDateString & ".xml" + vbCrLf + _
                                        "XML\STP\" & str_AbwLehrerKZ & "\" & str_AbwLehrerKZ & " " & d.ToShortDateString & ".xml")
                                End Select
                            ' R: room changes produce no export, only a log entry.
                            Case "R"
                                FehlerProtokoll("Für eine Raumänderung wurde kein Export geschrieben")
                            ' An unknown UnterRegel letter is logged once per record.
                            Case Else
                                FehlerProtokoll("Nicht identifizierbar Anweisung in labver.sbf ")
                        End Select

                    Else
                        ' Unusable records leave every file unchanged. The log line lists the key
                        ' fields read so far.
                        lbxInfo.Items.Add("Der Eintrag ist nicht verwertbar!!!")
                        InfoProtokoll("Der Eintrag ist nicht verwertbar!!! Zeile LABVER: Schulwoche: " & str_SW & " Stunde: " & str_Stunde & " Lehrer: " & str_AbwLehrerKZ & " Klasse: " & str_KlassenKz & " Fach: " & str_FachKZ & " Datum: " & CStr(d))
                    End If
                    ' One step for each record that reaches this point. Records skipped for an
                    ' unknown week were stepped before Continue For.
                    ToolStripProgressBar1.PerformStep()
                Next
            End If
            ' Selects the last list entry so the newest message is visible.
            lbxInfo.SetSelected(lbxInfo.Items.Count - 1, True)
        Catch ex As Exception
            ' Ends the run at the first uncaught exception, so the remaining rows are left
            ' unprocessed.
            FehlerProtokoll("class Basis sub btnGENVertretung:" & vbCrLf & ex.Message)
            lbxInfo.SetSelected(lbxInfo.Items.Count - 1, True)
        End Try
    End Sub

End Class
