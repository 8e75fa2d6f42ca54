Partial Public Class MasterForm
    Inherits System.Windows.Forms.Form

#Region "Importe"
    ''' <summary>
    ''' Exports every row of the student file, or of the student archive when archiv is True, to a
    ''' text file with one line per student and "~" after each field. The career data is exported
    ''' afterwards. Because of the extra archiv parameter, this handler is called with that flag
    ''' rather than bound to a button event.
    ''' </summary>
    Private Sub btnIMPSchüler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs, ByVal archiv As Boolean)
        activateForm(False)
        ' Each of these locals holds one output field for the current row and is assigned again on
        ' every pass before it is written. Several names do not match the column they carry.
        ' Geburtsort receives Telefax, Konf receives HandyNr, Passwort and Firma receive Sprache2
        ' and Sprache3, and Berufsnr receives SprachfoerderJN. So a field is identified by its
        ' place in the write sequence, not by its variable name.
        Dim Klassenname As String
        Dim Schueler_ID As String = ""
        Dim Anrede As String
        Dim Name As String
        Dim NamZus As String
        Dim Vorname As String
        Dim Geschlecht As String
        Dim Strasse As String
        Dim Hausnummer As String = ""
        Dim BlandWohnort As String
        Dim BundLand As String
        Dim Wohnort As String = ""
        Dim StrName As String = ""
        Dim ZusStrNam As String = ""
        Dim PLZ As String = ""
        Dim Bild As String = ""
        Dim NationKZ As String = ""
        Dim Telefon As String = ""
        Dim SchuleMail As String = ""
        Dim NationKZ2 As String = ""
        Dim TeilnReligion As String
        Dim ReligionsTeilnahme As String = ""
        Dim Konfession As String = ""
        Dim GebOrt As String = ""
        Dim Konf As String = ""
        Dim Geburtsort As String = ""
        Dim Muttersprache As String = ""
        Dim Passwort As String = ""
        Dim Firma As String = ""
        Dim Berufsnr As String
        Dim Berufsbez As String
        Dim Berufsfeld As String
        Dim Herkunseg As String
        Dim EntlassAusSchul As String
        Dim BeginnAusbild As String
        Dim EndeAusbild As String
        Dim Anlage As String
        Dim AnlageDat As String
        Dim Deaktivierungsdat As String
        Dim EinschulungsDat As String
        Dim EintrittAusbDat As String = ""
        Dim Vorbildung As String
        Dim AngBildABschluss As String
        Dim EntlassDatum As String
        Dim PruefDat As String
        Dim PruefungsNote As String
        Dim PruefungsPunkte As String
        Dim PruefBestandJN As String
        Dim PruefPunkte As String = ""
        Dim Pruefnote As String
        Dim PruefBestanden As String
        Dim Vertragsbeginn As String
        Dim VorvertragJN As String
        Dim EStatID As String
        Dim ESAdresseID As String
        Dim VorbildArt As String
        Dim VorbildVerb As String
        Dim Neuanfaenger As String
        Dim SchuelerStatus As String
        Dim BetreuungsUmf As String
        Dim BetreuungsArt As String
        Dim Schulpflicht As String
        Dim Praktikumstage As String
        Dim BenoetigtPU As String = ""
        Dim HatSonderPU As String = ""
        Dim PraktikumWochen As String
        Dim AbzVerkuerzg As String
        Dim Asylbew As String
        Dim Aussiedler As String
        Dim Bafoeg As String
        Dim Umschueler As String
        Dim Behinderung As String
        Dim ArtBehind As String
        Dim PflichtfreiwilligenD As String
        Dim Familienstand As String
        Dim Geburtsname As String
        Dim Geburtsland As String
        Dim SozialEmpfJN As String
        Dim HeimJN As String = ""
        Dim Realschulabschluss As String
        Dim LetzteBesKlasse As String
        Dim UnzurDeutschJN As String
        Dim VtNr As String
        Dim ErrBildAbschlus As String
        Dim EinwandererJahr As String
        Dim DatumRelAbmeld As String
        Dim Gastschuel As String
        Dim ZugKZ As String
        Dim PrivEMail As String
        Dim GebKreis As String
        Dim NameBezPers2 As String
        Dim VNameBezPers2 As String
        Dim StatusBezPers2 As String
        Dim StrabeHausNRBezPers2 As String = ""
        Dim StraheBezPers2 As String
        Dim PLZBezPers2 As String = ""
        Dim OrtBezPers2 As String = ""
        Dim TelefonBezPers2 As String = ""
        Dim TelefaxBezPers2 As String = ""
        Dim MobilBezPers2 As String = ""
        Dim eMailBezPers2 As String = ""
        Dim BundLand2 As String = ""
        Dim LandOrtBP2 As String = ""
        Dim NationKZBP2 As String = ""
        Dim AnredeBezPers2 As String = ""
        Dim TitelBezPers2 As String = ""
        Dim Geburtsdatum As String
        Dim OrtsteilBP2 As String = ""
        Dim EStatIDBP2 As String
        Dim ESAdresseIDBP2 As String
        Dim GeschlBezPers2 As String
        Dim BP2SorgJN As String
        Dim NameBezPers1 As String
        Dim VNameBezPers1 As String = ""
        Dim StatusBezPers1 As String
        Dim StrabeHausNRBezPers1 As String
        Dim StraheBezPers1 As String = ""
        Dim PLZBezPers1 As String
        Dim OrtBezPers1 As String
        Dim TelefonBezPers1 As String
        Dim TelefaxBezPers1 As String
        Dim MobilBezPers1 As String
        Dim eMailBezPers1 As String
        Dim BundLand1 As String
        Dim LandOrtBP1 As String
        Dim NationKZBP1 As String
        Dim AnredeBezPers1 As String
        Dim TitelBezPers1 As String
        Dim OrtsteilBP1 As String
        Dim EStatIDBP1 As String
        Dim ESAdresseIDBP1 As String
        Dim GeschlBezPers1 As String
        Dim BP2SorgJN1 As String
        Dim Jahrgang As String
        ' Starting at Nothing lets the outer Catch tell whether the output file was ever opened
        ' before it calls Close.
        Dim objWriter As System.IO.StreamWriter = Nothing

        ' Any error not caught by a field's own Try ends up here, where it is shown to the user
        ' and written to the log, the file is closed, and the rest of the export stops.
        Try
            ' dsExcel receives the single source table at index 0. The loop reads its rows, and
            ' the mapper initialisers receive the whole DataSet so they can build their value
            ' lists from its columns.
            Dim dsExcel As New DataSet
            Dim dsExportSchüler As New DataSet
            ' dsExportLaufbahn stays empty unless LAUFBAHN.SBF exists and loads. It is passed to
            ' laufbahn only after the student file has been written completely.
            Dim dsExportLaufbahn As New DataSet
            Dim dsLehrer As New DataSet
            Dim dsKlassen As New DataSet
            ' Root holds GetRoot() once, yet both output paths below call GetRoot() again and join
            ' it directly to the file name, so the root has to end with a path separator.
            Dim Root As String = GetRoot()

            ' The source is checked before the output file is created, so a missing source leaves
            ' any existing export file untouched.
            If archiv = True Then
                ' Only the file's existence is checked against the full path under
                ' GetMerkerSplan() plus "\d\". popIT receives just a file name and resolves it
                ' itself.
                If System.IO.File.Exists(m_Steuerung.GetMerkerSplan() + "\d\SARCHIV.SBF") Then
                    ' Copy() gives a table that belongs to no DataSet. A DataTable can be in only
                    ' one DataSet at a time, so this keeps Tables.Add from failing on ownership.
                    dsExcel.Tables.Add(popIT("SARCHIV.SBF").Copy())
                Else
                    ' The message appears only while m_ErrMessage is False. The flag is then set,
                    ' so later attempts skip the message but still return without exporting.
                    If Not m_ErrMessage Then
                        ' m_ErrMessage is the same form field that the room export sets, so once
                        ' either export has shown its not-imported hint, later attempts by either
                        ' one return silently.
                        MessageBox.Show("Sie haben ihre S-Plan-Dateien(Schüler-Archiv) noch nicht importiert")
                        m_ErrMessage = True
                    End If
                    ' The method leaves before the output file is created, so there is nothing to
                    ' close, and the form stays in whatever state activateForm(False) put it in.
                    Exit Sub
                End If
            Else
                ' For the current students the same pattern applies as for the archive: check the
                ' file, load a copy of the table into dsExcel, or show the hint once and return.
                If System.IO.File.Exists(m_Steuerung.GetMerkerSplan() + "\d\SCHUELER.SBF") Then
                    dsExcel.Tables.Add(popIT("_CHUELER.SBF").Copy())
                Else
                    If Not m_ErrMessage Then
                        MessageBox.Show("Sie haben ihre S-Plan-Dateien(Schüler) noch nicht importiert")
                        m_ErrMessage = True
                    End If
                    Exit Sub
                End If

            End If

            ' The career file is optional. If it is missing or fails to load, only a message
            ' appears, the student export continues, and laufbahn later receives an empty DataSet.
            Try
                ' Teacher and class data are taken from the form's m_dsLehrer and m_dsKlasse only
                ' in this branch. When the career file is absent, dsLehrer and dsKlassen keep the
                ' empty DataSets created above.
                If System.IO.File.Exists(m_Steuerung.GetMerkerSplan() + "\d\LAUFBAHN.SBF") Then
                    dsExportLaufbahn.Tables.Add(popIT("LAUFBAHN.SBF").Copy())
                    dsLehrer = m_dsLehrer
                    dsKlassen = m_dsKlasse
                Else
                    ' This branch only informs the user. Execution continues with an empty
                    ' dsExportLaufbahn, so the student export itself does not depend on the career
                    ' file.
                    MessageBox.Show("Die Datei Laufbahn.xml wurde nicht gefunden")
                End If
            Catch ex As Exception
                ' The Catch also covers a failure inside popIT or Tables.Add. dsExportLaufbahn
                ' then holds no table or only part of what was added before the exception.
                MessageBox.Show("Die Datei Laufbahn.SBF wurde nicht gefunden." & vbCrLf & _
                                "Laufbahndaten können nicht importiert werden.")
            End Try


            ' The archiv flag decides both the source table chosen earlier and the output file
            ' name here, so the two must stay paired. Archive rows never go into Schueler.txt, and
            ' current rows never go into Schueler_Archiv.txt.
            If archiv = True Then
                ' File.CreateText creates or overwrites the file and writes UTF-8. Archive and
                ' current students use different file names, so one export does not replace the
                ' other.
                objWriter = System.IO.File.CreateText(GetRoot() & "Schueler_Archiv.txt")
                ' The start message is added before the definition header is written, and the list
                ' is scrolled to it only after WriteDefSchueler returns.
                lbxInfo.Items.Add("*****Der Export des Schüler-Archivs wurde gestartet*****")
            Else
                objWriter = System.IO.File.CreateText(GetRoot() & "Schueler.txt")
                lbxInfo.Items.Add("*****Der Export der Schüler wurde gestartet*****")
            End If

            ' The definition is written before any row so that it heads the file.
            WriteDefSchueler(objWriter)

            ' Selecting the last entry scrolls the list so that the newest message stays visible.
            lbxInfo.SetSelected(lbxInfo.Items.Count - 1, True)
            Try
                ' With zero rows, Maximum would be -1, which the progress bar rejects with an
                ' exception, so the fallback value of 10 is used instead. With 120 rows, Maximum
                ' is 119. The loop then calls PerformStep 120 times, and the bar stops at 119
                ' because PerformStep never goes past Maximum.
                ToolStripProgressBar1.Maximum = dsExcel.Tables(0).Rows.Count - 1
            Catch ex As Exception
                ' The fallback Maximum of 10 only matters for an empty table. The loop below then
                ' makes no pass, so the bar stays at 0.
                ToolStripProgressBar1.Maximum = 10
            End Try

            ' Step and Value are set after Maximum, so the bar starts empty for each export run,
            ' whatever an earlier run left behind.
            ToolStripProgressBar1.Step = 1
            ToolStripProgressBar1.Value = 0

            ' x starts at 1 and goes up by one only after a row has been written and logged
            ' completely. A cancelled row or a row that throws into the outer handler is not
            ' counted.
            Dim x As Integer = 1

            ' The bar is advanced before the cancel check. Unlike the room export, Value is not
            ' reset to 0 on cancel, so the bar keeps the position it reached.
            For Each dr As DataRow In dsExcel.Tables(0).Rows
                ToolStripProgressBar1.PerformStep()
                ' DoEvents lets the form process the cancel click and repaint the progress bar
                ' between rows. Without it, the check below would never see a changed caption
                ' while the loop runs.
                Application.DoEvents()
                ' Cancellation is detected only by the button caption being exactly
                ' "abbrechen....", so any change to that text elsewhere must match here. On
                ' cancel, the file keeps the lines written so far, and the career export further
                ' down never runs.
                If btnAbbrechen.Text = "abbrechen...." Then
                    ' The cancel message is logged, but the completion message at the end is not.
                    ' This lets the user tell a cancelled run from a finished one in the list.
                    lbxInfo.Items.Add("*****Schülerimport abgebrochen*****")
                    lbxInfo.SetSelected(lbxInfo.Items.Count - 1, True)
                    ' Closing here flushes the lines already written. Exit Sub then skips both the
                    ' Close after the loop and the outer Catch, so this is the only place the file
                    ' is closed on this path.
                    objWriter.Close()
                    Exit Sub
                End If

                ' Every field sits in its own Try and always writes exactly one value followed by
                ' "~". A missing column or an unreadable value therefore yields the default
                ' instead of dropping the field, and every line keeps the same number of fields.
                ' The importer reads fields by position, so adding, removing or reordering a write
                ' here shifts every later column and must match WriteDefSchueler. As a rule, code
                ' and flag fields default to "0" and text and date fields to "".
                Try
                    ' A missing or unreadable class is written as "unbekannt" rather than left
                    ' empty.
                    If IsDBNull(dr("KlassenKZ")) Then Klassenname = "unbekannt" Else Klassenname = RemoveLineBreaks(CStr(dr("KlassenKZ")))
                Catch ex As Exception
                    ' The same "unknown" text is used when the column is missing or cannot be
                    ' converted, so a missing class and a null class look the same in the file.
                    Klassenname = "unbekannt"
                End Try
                objWriter.Write(Klassenname & "~")

                Try
                    ' A null id is written as "0", so every line still has a value in the id
                    ' position.
                    If IsDBNull(dr("SchuelerId")) Then Schueler_ID = "0" Else Schueler_ID = dr("SchuelerId")
                Catch ex As Exception
                    Schueler_ID = "0"
                End Try
                ' The id is written as read, without RemoveLineBreaks, and is assigned to a String
                ' variable, so a numeric id becomes its text form.
                objWriter.Write(Schueler_ID & "~")

                Try
                    ' Anrede follows the plain text pattern: a null gives "" and anything else
                    ' passes through RemoveLineBreaks before it is written.
                    If IsDBNull(dr("Anrede")) Then Anrede = "" Else Anrede = RemoveLineBreaks(dr("Anrede"))

                Catch ex As Exception
                    Anrede = ""
                End Try
                objWriter.Write(Anrede & "~")

                Try
                    ' Looking up a DataRow column by name ignores case when no two columns differ
                    ' only in case. So the log entry later, which reads "SchuelerName", reaches
                    ' this same Schuelername column.
                    If IsDBNull(dr("Schuelername")) Then Name = "" Else Name = RemoveLineBreaks(dr("Schuelername"))
                Catch ex As Exception
                    Name = ""
                End Try
                objWriter.Write(Name & "~")

                Try
                    ' Namenszusatz is written between the surname and the first name, so the
                    ' importer sees surname, name suffix, first name in that order.
                    If IsDBNull(dr("Namenszusatz")) Then NamZus = "" Else NamZus = RemoveLineBreaks(dr("Namenszusatz"))
                Catch ex As Exception
                    NamZus = ""
                End Try
                objWriter.Write(NamZus & "~")


                Try
                    If IsDBNull(dr("Vorname")) Then Vorname = "" Else Vorname = RemoveLineBreaks(dr("Vorname"))
                Catch ex As Exception
                    Vorname = ""
                End Try

                objWriter.Write(Vorname & "~")


                Try
                    If IsDBNull(dr("Geschlecht")) Then
                        Geschlecht = "0"
                    Else
                        Geschlecht = dr("Geschlecht")
                        ' Only "M" gives 0. "W", a blank or any other non-null value gives 1, and
                        ' only a null value also gives 0.
                        If Geschlecht = "M" Then Geschlecht = "0" Else Geschlecht = "1"
                    End If
                Catch ex As Exception
                    ' An exception here gives "0", the same value as a null or "M", so only an
                    ' explicit non-"M" value produces 1.
                    Geschlecht = "0"
                End Try

                ' Unlike the mapped text fields, the gender value is compared without
                ' RemoveLineBreaks. An "M" followed by a line break would therefore not match and
                ' would give 1.
                objWriter.Write(Geschlecht & "~")

                Try
                    If IsDBNull(dr("Strasse")) Then
                        Strasse = ""
                        Hausnummer = ""
                    Else
                        ' The raw street text is kept in Strasse so that HausNr can split the
                        ' house number from the unprocessed value.
                        Strasse = dr("Strasse")
                        ' HausNr receives the street value before RemoveLineBreaks is applied, and RemoveLineBreaks is applied
                        ' to both parts only afterwards. Changing this order would give HausNr the
                        ' processed string instead of the raw one.
                        Hausnummer = HausNr(Strasse)
                        Strasse = RemoveLineBreaks(Strasse)
                        Hausnummer = RemoveLineBreaks(Hausnummer)
                    End If
                Catch ex As Exception
                    Strasse = ""
                End Try
                ' Street and house number are written as two separate fields, street first.
                objWriter.Write(Strasse & "~" & Hausnummer & "~")

                Try
                    If IsDBNull(dr("BlandWohnort")) Then BlandWohnort = "" Else BlandWohnort = RemoveLineBreaks(dr("BlandWohnort"))
                Catch ex As Exception
                    BlandWohnort = ""
                End Try
                objWriter.Write(BlandWohnort & "~")

                Try
                    If IsDBNull(dr("BundLand")) Then BundLand = "" Else BundLand = RemoveLineBreaks(dr("BundLand"))
                Catch ex As Exception
                    BundLand = ""
                End Try
                objWriter.Write(BundLand & "~")

                Try
                    If IsDBNull(dr("Wohnort")) Then
                        Wohnort = ""
                        StrName = ""
                    Else
                        ' ToString is used here instead of an implicit conversion, so Wohnort is
                        ' always a String before it is passed to the mapper.
                        Wohnort = dr("Wohnort").ToString
                        ' While blOrtsnamenTrennen is off, result stays {"", ""}. The check below
                        ' then sets StrName to "" and leaves the town unchanged, so the split
                        ' field is written empty.
                        Dim result As String() = {"", ""}

                        ' The town value is split only when the blOrtsnamenTrennen option is set.
                        ' Translation mapper 1 is filled from the Wohnort column of the source
                        ' table the first time it is needed and is reused for every later row.
                        If m_Steuerung.m_merkerAssi4.blOrtsnamenTrennen = True Then
                            If m_WL_Mapper.CheckTranslationInitialised(1) = False Then GetTranslationMapperInit(dsExcel, 1, "Wohnort")
                            ' The mapper returns an array whose first element is taken as the town
                            ' and whose second as the extra name. Only the second element decides
                            ' whether the first is used.
                            result = m_WL_Mapper.GetMappendValueForTranslation(Wohnort, 1)
                        End If

                        ' result(0) replaces the town only when result(1) is not empty. For
                        ' example, {"A", "B"} gives Wohnort "A" and StrName "B", while {"", ""}
                        ' keeps the town as read. The empty Catch keeps the town as read if the
                        ' result has fewer than two entries.
                        Try
                            If result(1) = "" Then
                                StrName = ""
                            Else
                                StrName = result(1)
                                Wohnort = result(0)
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                Catch ex As Exception
                    ' A failure anywhere in the town handling, including in the mapper, clears
                    ' both the town and the extra name together, so neither field carries a
                    ' partial result.
                    Wohnort = ""
                    StrName = ""
                End Try
                ' In this field RemoveLineBreaks is applied at write time rather than when the value is read, so
                ' Wohnort and StrName are mapped in their raw form above.
                objWriter.Write(RemoveLineBreaks(Wohnort) & "~" & RemoveLineBreaks(StrName) & "~")

                Try
                    ' The postcode is treated as text, so leading zeros are kept exactly as the
                    ' source column holds them.
                    If IsDBNull(dr("PLZ")) Then PLZ = "" Else PLZ = RemoveLineBreaks(dr("PLZ"))
                Catch ex As Exception
                    PLZ = ""
                End Try
                objWriter.Write(PLZ & "~")

                Try
                    ' Bild is copied as text through RemoveLineBreaks, and a null gives an empty
                    ' field.
                    If IsDBNull(dr("Bild")) Then Bild = "" Else Bild = RemoveLineBreaks(dr("Bild"))
                Catch ex As Exception
                    Bild = ""
                End Try
                objWriter.Write(Bild & "~")

                Try
                    ' Both nationality fields are converted through GetStaatsAngehID2, and a null
                    ' value gives "0".
                    If IsDBNull(dr("NationKZ")) Then NationKZ = "0" Else NationKZ = GetStaatsAngehID2(dr("NationKZ"))
                Catch ex As Exception
                    NationKZ = "0"
                End Try
                objWriter.Write(NationKZ & "~")

                Try
                    ' Telefon is read raw. RemoveLineBreaks is applied only in the write below, so
                    ' the Catch value and the read value go through the same processing.
                    If IsDBNull(dr("Telefon")) Then Telefon = "" Else Telefon = dr("Telefon")

                Catch ex As Exception
                    Telefon = ""
                End Try
                objWriter.Write(RemoveLineBreaks(Telefon) & "~")

                Try
                    ' TeilnReligion carries the ProfilESID column and defaults to "0".
                    ' RemoveLineBreaks is applied when reading and again when writing, so the
                    ' value is processed twice.
                    If IsDBNull(dr("ProfilESID")) Then TeilnReligion = "0" Else TeilnReligion = RemoveLineBreaks(dr("ProfilESID"))
                Catch Ex As Exception
                    TeilnReligion = "0"
                End Try
                objWriter.Write(RemoveLineBreaks(TeilnReligion) & "~")

                Try
                    ' Konf carries the HandyNr column. The field sits between the ProfilESID value
                    ' and the Telefax value in the output.
                    If IsDBNull(dr("HandyNr")) Then Konf = "" Else Konf = RemoveLineBreaks(dr("HandyNr"))
                Catch ex As Exception
                    Konf = ""
                End Try

                objWriter.Write(RemoveLineBreaks(Konf) & "~")

                Try
                    ' Geburtsort carries the Telefax column, and a null or failure gives an empty
                    ' field.
                    If IsDBNull(dr("Telefax")) Then Geburtsort = "" Else Geburtsort = RemoveLineBreaks(dr("Telefax"))
                Catch ex As Exception
                    Geburtsort = ""
                End Try
                objWriter.Write(Geburtsort & "~")

                Try
                    ' SchuleMail is written in the position after the fax field and before the
                    ' second nationality.
                    If IsDBNull(dr("SchuleMail")) Then SchuleMail = "" Else SchuleMail = RemoveLineBreaks(dr("SchuleMail"))
                Catch ex As Exception
                    SchuleMail = ""
                End Try
                objWriter.Write(SchuleMail & "~")

                Try
                    ' The second nationality uses the same GetStaatsAngehID2 conversion and the
                    ' same "0" default as the first, so both positions share one encoding.
                    If IsDBNull(dr("NationKZ2")) Then NationKZ2 = "0" Else NationKZ2 = GetStaatsAngehID2(dr("NationKZ2"))
                Catch ex As Exception
                    NationKZ2 = "0"
                End Try
                objWriter.Write(NationKZ2 & "~")

                Try
                    If IsDBNull(dr("TeilnReligionIn")) Then
                        ReligionsTeilnahme = "KE"
                    Else
                        ' Each value list is initialised once, on the first non-null value, from
                        ' the matching column of the source table. After that, the list number
                        ' alone selects the mapping, so the numbers 33, 26, 39, 64 and 90 must
                        ' stay paired with their columns. A null TeilnReligionIn gives "KE".
                        If m_WL_Mapper.CheckWLInitialised(33) = False Then GetWertelisteMapperInit(dsExcel, 33, "TeilnReligionIn", "WL_SCHLUESSEL")
                        ' The value passes through RemoveLineBreaks before the lookup, so the
                        ' mapping key never includes a line break from the source.
                        ReligionsTeilnahme = m_WL_Mapper.GetMappendValueForWL(RemoveLineBreaks(dr("TeilnReligionIn")), 33)
                    End If
                Catch ex As Exception
                    ' A failure in either the list setup or the lookup also gives "KE", so this
                    ' field is never written empty.
                    ReligionsTeilnahme = "KE"
                End Try
                objWriter.Write(ReligionsTeilnahme & "~")

                Try
                    ' Konfession uses list 26. A null or failing value is written empty here,
                    ' whereas TeilnReligionIn falls back to "KE".
                    If IsDBNull(dr("KonfessKnz")) Then
                        Konfession = ""
                    Else
                        If m_WL_Mapper.CheckWLInitialised(26) = False Then GetWertelisteMapperInit(dsExcel, 26, "KonfessKnz", "WL_SCHLUESSEL")
                        Konfession = m_WL_Mapper.GetMappendValueForWL(RemoveLineBreaks(dr("KonfessKnz")), 26)
                    End If
                Catch ex As Exception
                    Konfession = ""
                End Try
                objWriter.Write(Konfession & "~")

                Try
                    ' GebOrt carries the Geburtsort column as plain text. Geburtsort the variable
                    ' already holds the fax number.
                    If IsDBNull(dr("Geburtsort")) Then GebOrt = "" Else GebOrt = RemoveLineBreaks(dr("Geburtsort"))
                Catch ex As Exception
                    GebOrt = ""
                End Try
                objWriter.Write(GebOrt & "~")

                ' strSprache1, strSprache and strSprache2 are written only after the ESFSFID1 to
                ' ESFSFID3 blocks have assigned them, so those three columns decide what appears
                ' in those positions.
                Dim strSprache1 As String
                Dim strSprache As String
                Dim strSprache2 As String
                Try
                    ' List 90 is initialised here even when Sprache1 is null, because Sprache2 and
                    ' Sprache3 below map through list 90 without checking it themselves. Moving or
                    ' removing this call would leave those two fields depending on whether an
                    ' earlier row had already set the list up.
                    If m_WL_Mapper.CheckWLInitialised(90) = False Then GetWertelisteMapperInitSprachen(dsExcel, 90, "Sprache1", "WL_SCHLUESSEL")
                    ' Sprache1 goes through the mapper as the first language field. A null
                    ' Sprache1 writes an empty field, but list 90 has already been set up by the
                    ' call above.
                    If IsDBNull(dr("Sprache1")) Then
                        Muttersprache = ""
                        strSprache1 = ""
                    Else
                        Muttersprache = m_WL_Mapper.GetMappendValueForWL(RemoveLineBreaks(dr("Sprache1")), 90)
                    End If
                Catch ex As Exception
                    Muttersprache = ""
                    strSprache1 = ""

                End Try
                objWriter.Write(Muttersprache & "~")
                Try
                    If IsDBNull(dr("Sprache2")) Then
                        Passwort = ""
                        strSprache = ""
                    Else
                        ' Passwort carries the Sprache2 column, mapped through list 90 like
                        ' Sprache1, and a null gives an empty field.
                        Passwort = m_WL_Mapper.GetMappendValueForWL(RemoveLineBreaks(dr("Sprache2")), 90)
                    End If
                Catch ex As Exception
                    Passwort = ""
                    strSprache = ""
                End Try
                objWriter.Write(Passwort & "~")

                Try

                    If IsDBNull(dr("Sprache3")) Then
                        Firma = ""
                        strSprache2 = ""
                    Else
                        ' Firma carries the Sprache3 column, mapped through the same list 90, so
                        ' all three language fields share one value table.
                        Firma = m_WL_Mapper.GetMappendValueForWL(RemoveLineBreaks(dr("Sprache3")), 90)
                    End If
                Catch ex As Exception
                    Firma = ""
                    strSprache2 = ""

                End Try
                objWriter.Write(Firma & "~")

                Try
                    If IsDBNull(dr("SprachfoerderJN")) Then
                        Berufsnr = "0"
                    Else
                        Berufsnr = dr("SprachfoerderJN")
                        ' This flag is inverted relative to the J-based flags: only "N" gives 0,
                        ' and any other value, including an unexpected one, gives 1. The same rule
                        ' applies to BehinderungJN and HeimJN.
                        If Berufsnr = "N" Then Berufsnr = "0" Else Berufsnr = "1"
                    End If
                Catch ex As Exception
                    ' A failure gives "0", like a null, so only a readable non-"N" value produces
                    ' 1.
                    Berufsnr = "0"
                End Try
                objWriter.Write(Berufsnr & "~")


                Try
                    If IsDBNull(dr("Muttersprache")) Then
                        Berufsbez = ""
                    Else
                        ' Berufsbez carries the Muttersprache column, mapped through list 39
                        ' rather than the language list 90 used for Sprache1 to Sprache3.
                        If m_WL_Mapper.CheckWLInitialised(39) = False Then GetWertelisteMapperInit(dsExcel, 39, "Muttersprache", "WL_SCHLUESSEL")
                        Berufsbez = m_WL_Mapper.GetMappendValueForWL(RemoveLineBreaks(dr("Muttersprache")), 39)
                    End If
                Catch ex As Exception
                    Berufsbez = ""
                End Try
                objWriter.Write(Berufsbez & "~")


                Try
                    ' A null value in this field gives "N" rather than an empty string.
                    If IsDBNull(dr("Passwort")) Then Berufsfeld = "N" Else Berufsfeld = RemoveLineBreaks(dr("Passwort"))
                Catch ex As Exception
                    Berufsfeld = "N"
                End Try
                objWriter.Write(Berufsfeld & "~")
                Try
                    ' Herkunseg carries the FirmaId column.
                    If IsDBNull(dr("FirmaId")) Then
                        Herkunseg = "0"
                    Else
                        ' The company id is written with a leading minus, so 42 becomes "-42". A
                        ' null value gives "0" without a sign.
                        Dim Minus As String = "-"
                        Herkunseg = Minus & RemoveLineBreaks(dr("FirmaId"))
                    End If
                Catch ex As Exception
                    Herkunseg = "0"
                End Try
                objWriter.Write(Herkunseg & "~")

                Try
                    ' These four fields copy BerufsNr, BerufsBezeichng, Berufsfeld and
                    ' Herkunftsart as plain text in that order. The variable names suggest other
                    ' meanings, but the columns read here are what fills these positions.
                    If IsDBNull(dr("BerufsNr")) Then EntlassAusSchul = "" Else EntlassAusSchul = RemoveLineBreaks(dr("BerufsNr"))
                Catch ex As Exception
                    EntlassAusSchul = ""
                End Try
                objWriter.Write(EntlassAusSchul & "~")

                Try
                    If IsDBNull(dr("BerufsBezeichng")) Then BeginnAusbild = "" Else BeginnAusbild = RemoveLineBreaks(dr("BerufsBezeichng"))
                Catch ex As Exception
                    BeginnAusbild = ""
                End Try
                objWriter.Write(BeginnAusbild & "~")

                Try
                    If IsDBNull(dr("Berufsfeld")) Then EndeAusbild = "" Else EndeAusbild = RemoveLineBreaks(dr("Berufsfeld"))
                Catch ex As Exception
                    EndeAusbild = ""
                End Try
                objWriter.Write(EndeAusbild & "~")
                Try
                    If IsDBNull(dr("Herkunftsart")) Then Anlage = "" Else Anlage = RemoveLineBreaks(dr("Herkunftsart"))
                Catch ex As Exception
                    Anlage = ""
                End Try
                objWriter.Write(Anlage & "~")
                Try
                    ' PruefPunkte carries the school leaving date from EntlassAusSchul, with no
                    ' year check, so any value that IsDate accepts is formatted.
                    If IsDBNull(dr("EntlassAusSchul")) Then
                        PruefPunkte = ""
                    Else
                        ' Dates are written as day.month.year with leading zeros, so 1 August 2014
                        ' becomes "01.08.2014". A value that is not a date gives an empty field.
                        If IsDate(dr("EntlassAusSchul")) Then PruefPunkte = Format(CDate(dr("EntlassAusSchul")), "dd.MM.yyyy") Else PruefPunkte = ""
                    End If
                Catch ex As Exception
                    PruefPunkte = ""
                End Try
                objWriter.Write(PruefPunkte & "~")
                Try
                    If IsDBNull(dr("BeginnAusbild")) Then
                        Pruefnote = ""
                    Else
                        ' Besides being a date, the value must fall after the year 1900, so
                        ' placeholder dates such as 30.12.1899 come out empty. And does not
                        ' short-circuit, so for a non-date value Year() throws; the Catch then
                        ' gives the same empty result.
                        If IsDate(dr("BeginnAusbild")) And Year(dr("BeginnAusbild")) > 1900 Then Pruefnote = Format(CDate(dr("BeginnAusbild")), "dd.MM.yyyy") Else Pruefnote = ""
                    End If
                Catch ex As Exception
                    Pruefnote = ""
                End Try
                objWriter.Write(Pruefnote & "~")

                Try
                    If IsDBNull(dr("EndeAusbild")) Then
                        PruefBestanden = ""
                    Else
                        ' The end-of-training date follows the same rule as the start date: it
                        ' must be a date after 1900, or the field is written empty.
                        If IsDate(dr("EndeAusbild")) And Year(dr("EndeAusbild")) > 1900 Then PruefBestanden = Format(CDate(dr("EndeAusbild")), "dd.MM.yyyy") Else PruefBestanden = ""
                    End If
                Catch ex As Exception
                    PruefBestanden = ""
                End Try
                objWriter.Write(PruefBestanden & "~")

                Try
                    ' Without the 1900 check, a placeholder date passes through, so 30 December
                    ' 1899 is written as "30.12.1899" rather than left empty.
                    If IsDBNull(dr("AnlageDatum")) Then
                        AnlageDat = ""
                    Else
                        If IsDate(dr("AnlageDatum")) Then AnlageDat = Format(CDate(dr("AnlageDatum")), "dd.MM.yyyy") Else AnlageDat = ""
                    End If
                Catch ex As Exception
                    AnlageDat = ""
                End Try
                objWriter.Write(AnlageDat & "~")

                Try
                    ' The deactivation date uses the IsDate-only rule, like AnlageDatum.
                    If IsDBNull(dr("DeaktivDatum")) Then
                        Deaktivierungsdat = ""
                    Else
                        If IsDate(dr("DeaktivDatum")) Then Deaktivierungsdat = Format(CDate(dr("DeaktivDatum")), "dd.MM.yyyy") Else Deaktivierungsdat = ""
                    End If
                Catch ex As Exception
                    Deaktivierungsdat = ""
                End Try
                objWriter.Write(Deaktivierungsdat & "~")

                Try
                    ' The enrolment date uses the IsDate-only rule, so its output depends only on
                    ' whether the value converts.
                    If IsDBNull(dr("DatumEinschul")) Then
                        EinschulungsDat = ""
                    Else
                        If IsDate(dr("DatumEinschul")) Then EinschulungsDat = Format(CDate(dr("DatumEinschul")), "dd.MM.yyyy") Else EinschulungsDat = ""
                    End If
                Catch ex As Exception
                    EinschulungsDat = ""
                End Try
                objWriter.Write(EinschulungsDat & "~")

                Try
                    If IsDBNull(dr("EintrittKlasse")) Then
                        EintrittAusbDat = ""
                    Else
                        ' EintrittAusbDat carries the EintrittKlasse column, formatted as a
                        ' day.month.year date.
                        If IsDate(dr("EintrittKlasse")) Then EintrittAusbDat = Format(CDate(dr("EintrittKlasse")), "dd.MM.yyyy") Else EintrittAusbDat = ""
                    End If
                Catch ex As Exception
                    EintrittAusbDat = ""
                End Try
                objWriter.Write(EintrittAusbDat & "~")

                Try
                    ' Vorbildung and AngBildAbschlus are free text and default to empty.
                    If IsDBNull(dr("Vorbildung")) Then Vorbildung = "" Else Vorbildung = RemoveLineBreaks(dr("Vorbildung"))
                Catch ex As Exception
                    Vorbildung = ""
                End Try
                objWriter.Write(Vorbildung & "~")

                Try
                    If IsDBNull(dr("AngBildAbschlus")) Then AngBildABschluss = "" Else AngBildABschluss = RemoveLineBreaks(dr("AngBildAbschlus"))
                Catch ex As Exception
                    AngBildABschluss = ""
                End Try
                objWriter.Write(AngBildABschluss & "~")

                Try
                    ' EntlassAusSchul is read a second time with the same formatting, so two
                    ' positions on each line hold the same leaving date.
                    If IsDBNull(dr("EntlassAusSchul")) Then
                        EntlassDatum = ""
                    Else
                        If IsDate(dr("EntlassAusSchul")) Then EntlassDatum = Format(CDate(dr("EntlassAusSchul")), "dd.MM.yyyy") Else EntlassDatum = ""
                    End If
                Catch ex As Exception
                    EntlassDatum = ""
                End Try
                objWriter.Write(EntlassDatum & "~")

                Try
                    If IsDBNull(dr("PruefungsDatum")) Then
                        PruefDat = ""
                    Else
                        ' The exam date uses the IsDate-only rule, without the 1900 limit.
                        If IsDate(dr("PruefungsDatum")) Then PruefDat = Format(CDate(dr("PruefungsDatum")), "dd.MM.yyyy") Else PruefDat = ""
                    End If
                Catch ex As Exception
                    PruefDat = ""
                End Try
                objWriter.Write(PruefDat & "~")

                Try
                    ' PruefungsNote is a String, so the assigned 0 becomes "0", and .ToString
                    ' below returns the same text. The Catch writes "666" in place of the value.
                    If IsDBNull(dr("PruefungsNote")) Then PruefungsNote = 0 Else PruefungsNote = RemoveLineBreaks(dr("PruefungsNote"))
                Catch ex As Exception
                    PruefungsNote = 666
                End Try
                objWriter.Write(PruefungsNote.ToString & "~")

                Try
                    ' Exam points follow the same pattern: "0" for null, the processed text
                    ' otherwise, and "666" when reading fails.
                    If IsDBNull(dr("PruefungsPunkte")) Then PruefungsPunkte = 0 Else PruefungsPunkte = RemoveLineBreaks(dr("PruefungsPunkte"))
                Catch ex As Exception
                    PruefungsPunkte = 666
                End Try
                objWriter.Write(PruefungsPunkte.ToString & "~")

                Try
                    If IsDBNull(dr("PruefBestandJN")) Then
                        PruefBestandJN = "0"
                    Else
                        PruefBestandJN = dr("PruefBestandJN")
                        ' J-based flags write 1 only for exactly "J". Null, "N" or any other value
                        ' gives 0.
                        If PruefBestandJN = "J" Then PruefBestandJN = "1" Else PruefBestandJN = "0"
                    End If
                Catch ex As Exception
                    PruefBestandJN = "0"
                End Try
                ' PruefBestandJN is already a String, so .ToString leaves "0" or "1" unchanged.
                objWriter.Write(PruefBestandJN.ToString & "~")

                Try
                    If IsDBNull(dr("Vertragsbeginn")) Then
                        Vertragsbeginn = ""
                    Else
                        If IsDate(dr("Vertragsbeginn")) Then Vertragsbeginn = Format(CDate(dr("Vertragsbeginn")), "dd.MM.yyyy") Else Vertragsbeginn = ""
                    End If
                Catch ex As Exception
                    Vertragsbeginn = ""
                End Try
                objWriter.Write(Vertragsbeginn & "~")

                Try
                    If IsDBNull(dr("VorvertragJN")) Then
                        VorvertragJN = "0"
                    Else
                        ' Here the flag passes through RemoveLineBreaks before the "J" comparison,
                        ' whereas PruefBestandJN compares the raw value.
                        VorvertragJN = RemoveLineBreaks(dr("VorvertragJN"))
                        If VorvertragJN = "J" Then VorvertragJN = "1" Else VorvertragJN = "0"
                    End If
                Catch ex As Exception
                    VorvertragJN = "0"
                End Try
                objWriter.Write(VorvertragJN & "~")

                Try
                    ' EStatID and ESAdresseID are identifiers that default to "0", so a missing id
                    ' still leaves a numeric value in its position.
                    If IsDBNull(dr("EStatID")) Then EStatID = "0" Else EStatID = RemoveLineBreaks(dr("EStatID"))
                Catch ex As Exception
                    EStatID = "0"
                End Try
                objWriter.Write(EStatID & "~")

                Try
                    If IsDBNull(dr("ESAdresseID")) Then ESAdresseID = "0" Else ESAdresseID = RemoveLineBreaks(dr("ESAdresseID"))
                Catch ex As Exception
                    ESAdresseID = "0"
                End Try
                objWriter.Write(ESAdresseID & "~")


                Try
                    If IsDBNull(dr("ESFSFID1")) Then
                        strSprache1 = "0"
                    Else
                        ' ESFSFID1 to ESFSFID3 fill three consecutive positions. Each defaults to
                        ' "0" on a null or a failure.
                        strSprache1 = RemoveLineBreaks(dr("ESFSFID1"))
                    End If
                Catch ex As Exception
                    strSprache1 = "0"
                End Try
                objWriter.Write(strSprache1 & "~")

                Try
                    If IsDBNull(dr("ESFSFID2")) Then strSprache = "0" Else strSprache = RemoveLineBreaks(dr("ESFSFID2"))
                Catch ex As Exception
                    strSprache = "0"
                End Try
                objWriter.Write(strSprache & "~")

                Try
                    If IsDBNull(dr("ESFSFID3")) Then
                        strSprache2 = "0"
                    Else
                        strSprache2 = RemoveLineBreaks(dr("ESFSFID3"))
                    End If
                Catch ex As Exception
                    strSprache2 = "0"
                End Try
                objWriter.Write(strSprache2 & "~")

                Try
                    ' VorbildArt and VorbildVerbal are written after the three ESFSFID fields as
                    ' free text.
                    If IsDBNull(dr("VorbildArt")) Then VorbildArt = "" Else VorbildArt = RemoveLineBreaks(dr("VorbildArt"))
                Catch ex As Exception
                    VorbildArt = ""
                End Try
                objWriter.Write(VorbildArt & "~")

                Try
                    If IsDBNull(dr("VorbildVerbal")) Then VorbildVerb = "" Else VorbildVerb = RemoveLineBreaks(dr("VorbildVerbal"))
                Catch ex As Exception
                    VorbildVerb = ""
                End Try
                objWriter.Write(VorbildVerb & "~")

                Try
                    ' Neuanfaenger is copied as text, not converted like the J flags, so whatever
                    ' code the source holds reaches the file.
                    If IsDBNull(dr("Neuanfaenger")) Then Neuanfaenger = "" Else Neuanfaenger = RemoveLineBreaks(dr("Neuanfaenger"))
                Catch ex As Exception
                    Neuanfaenger = ""
                End Try

                objWriter.Write(Neuanfaenger & "~")

                Try
                    If IsDBNull(dr("SchuelerStatus")) Then SchuelerStatus = "" Else SchuelerStatus = RemoveLineBreaks(dr("SchuelerStatus"))
                Catch ex As Exception
                    SchuelerStatus = ""
                End Try
                objWriter.Write(SchuelerStatus & "~")


                Try
                    ' BetreuungsUmf, BetreuungsArt and Schulpflicht are copied as text and default
                    ' to "0", not to empty.
                    If IsDBNull(dr("BetreuungsUmf")) Then BetreuungsUmf = "0" Else BetreuungsUmf = RemoveLineBreaks(dr("BetreuungsUmf"))
                Catch ex As Exception
                    BetreuungsUmf = "0"
                End Try
                objWriter.Write(BetreuungsUmf & "~")

                Try
                    If IsDBNull(dr("BetreuungsArt")) Then BetreuungsArt = "0" Else BetreuungsArt = RemoveLineBreaks(dr("BetreuungsArt"))
                Catch ex As Exception
                    BetreuungsArt = "0"
                End Try
                objWriter.Write(BetreuungsArt & "~")


                Try
                    If IsDBNull(dr("Schulpflicht")) Then Schulpflicht = "0" Else Schulpflicht = RemoveLineBreaks(dr("Schulpflicht"))
                Catch ex As Exception
                    Schulpflicht = "0"
                End Try
                objWriter.Write(Schulpflicht & "~")
                Try
                    ' PraktikumTage is copied as text with a "0" default, like the numeric code
                    ' fields.
                    If IsDBNull(dr("PraktikumTage")) Then Praktikumstage = "0" Else Praktikumstage = RemoveLineBreaks(dr("PraktikumTage"))
                Catch ex As Exception
                    Praktikumstage = "0"
                End Try
                objWriter.Write(Praktikumstage & "~")

                Try
                    If IsDBNull(dr("BenoetigtSonPU")) Then
                        BenoetigtPU = "0"
                    Else
                        ' BenoetigtSonPU and HatSonderPU both use the J rule after
                        ' RemoveLineBreaks: only an exact "J" gives 1.
                        BenoetigtPU = RemoveLineBreaks(dr("BenoetigtSonPU"))
                        If BenoetigtPU = "J" Then BenoetigtPU = "1" Else BenoetigtPU = "0"
                    End If
                Catch ex As Exception
                    BenoetigtPU = "0"
                End Try
                objWriter.Write(BenoetigtPU & "~")
                Try
                    If IsDBNull(dr("HatSonderPU")) Then
                        HatSonderPU = "0"
                    Else
                        HatSonderPU = RemoveLineBreaks(dr("HatSonderPU"))
                        If HatSonderPU = "J" Then HatSonderPU = "1" Else HatSonderPU = "0"
                    End If
                Catch ex As Exception
                    HatSonderPU = "0"
                End Try
                objWriter.Write(HatSonderPU & "~")

                Try
                    ' PraktikumWochen and ABZeitVerkuerzg are copied as text with "0" as the
                    ' default for null or failure.
                    If IsDBNull(dr("PraktikumWochen")) Then PraktikumWochen = "0" Else PraktikumWochen = RemoveLineBreaks(dr("PraktikumWochen"))
                Catch ex As Exception
                    PraktikumWochen = "0"
                End Try
                objWriter.Write(PraktikumWochen & "~")

                Try
                    If IsDBNull(dr("ABZeitVerkuerzg")) Then AbzVerkuerzg = "0" Else AbzVerkuerzg = RemoveLineBreaks(dr("ABZeitVerkuerzg"))
                Catch ex As Exception
                    AbzVerkuerzg = "0"
                End Try
                objWriter.Write(AbzVerkuerzg & "~")
                Try
                    If IsDBNull(dr("AsylbewerberJN")) Then
                        Asylbew = "0"
                    Else
                        ' The four flags from AsylbewerberJN to UmschuelerJN share the J rule. For
                        ' example, "J" gives 1, while "N", "j" or a blank gives 0, because the
                        ' comparison is exact and case-sensitive under the default text compare.
                        Asylbew = RemoveLineBreaks(dr("AsylbewerberJN"))
                        If Asylbew = "J" Then Asylbew = "1" Else Asylbew = "0"
                    End If
                Catch ex As Exception
                    Asylbew = "0"
                End Try
                objWriter.Write(Asylbew & "~")

                Try
                    If IsDBNull(dr("AussiedlerJN")) Then
                        Aussiedler = "0"
                    Else
                        Aussiedler = RemoveLineBreaks(dr("AussiedlerJN"))
                        If Aussiedler = "J" Then Aussiedler = "1" Else Aussiedler = "0"
                    End If
                Catch ex As Exception
                    Aussiedler = "0"
                End Try
                objWriter.Write(Aussiedler & "~")
                Try
                    If IsDBNull(dr("BaFoegJN")) Then
                        Bafoeg = "0"
                    Else
                        Bafoeg = RemoveLineBreaks(dr("BaFoegJN"))
                        If Bafoeg = "J" Then Bafoeg = "1" Else Bafoeg = "0"
                    End If
                Catch ex As Exception
                    Bafoeg = "0"
                End Try
                objWriter.Write(Bafoeg & "~")
                Try
                    If IsDBNull(dr("UmschuelerJN")) Then
                        Umschueler = "0"
                    Else
                        Umschueler = RemoveLineBreaks(dr("UmschuelerJN"))
                        If Umschueler = "J" Then Umschueler = "1" Else Umschueler = "0"
                    End If
                Catch ex As Exception
                    Umschueler = "0"
                End Try
                objWriter.Write(Umschueler & "~")
                Try
                    If IsDBNull(dr("BehinderungJN")) Then
                        Behinderung = "0"
                    Else
                        ' BehinderungJN uses the inverted rule, so a blank value gives 1 here,
                        ' while the same blank would give 0 in the J-based flags around it.
                        Behinderung = RemoveLineBreaks(dr("BehinderungJN"))
                        If Behinderung = "N" Then Behinderung = "0" Else Behinderung = "1"
                    End If
                Catch ex As Exception
                    Behinderung = "0"
                End Try
                objWriter.Write(Behinderung & "~")

                Try
                    If IsDBNull(dr("ArtBehinderung")) Then ArtBehind = "" Else ArtBehind = RemoveLineBreaks(dr("ArtBehinderung"))
                Catch ex As Exception
                    ArtBehind = ""
                End Try
                objWriter.Write(ArtBehind & "~")
                Try
                    If IsDBNull(dr("PflichtFreiwill")) Then
                        PflichtfreiwilligenD = "0"
                    Else
                        ' PflichtFreiwill returns to the J rule after the inverted disability
                        ' flag, so the rule changes field by field and must be checked per
                        ' position.
                        PflichtfreiwilligenD = RemoveLineBreaks(dr("PflichtFreiwill"))
                        If PflichtfreiwilligenD = "J" Then PflichtfreiwilligenD = "1" Else PflichtfreiwilligenD = "0"
                    End If
                Catch ex As Exception
                    PflichtfreiwilligenD = "0"
                End Try
                objWriter.Write(PflichtfreiwilligenD & "~")

                Try
                    ' Familienstand and Geburtsname are plain text with empty defaults.
                    If IsDBNull(dr("Familienstand")) Then Familienstand = "" Else Familienstand = RemoveLineBreaks(dr("Familienstand"))
                Catch ex As Exception
                    Familienstand = ""
                End Try
                objWriter.Write(Familienstand & "~")

                Try
                    If IsDBNull(dr("Geburtsname")) Then Geburtsname = "" Else Geburtsname = RemoveLineBreaks(dr("Geburtsname"))
                Catch ex As Exception
                    Geburtsname = ""
                End Try
                objWriter.Write(Geburtsname & "~")

                Try
                    ' The birth country is converted through GetStaatsAngehViaSTring before RemoveLineBreaks,
                    ' unlike the two nationality fields, which use GetStaatsAngehID2.
                    If IsDBNull(dr("Geburtsland")) Then Geburtsland = "" Else Geburtsland = RemoveLineBreaks(GetStaatsAngehViaSTring(dr("Geburtsland")))
                Catch ex As Exception
                    Geburtsland = ""
                End Try
                objWriter.Write(Geburtsland & "~")

                Try
                    If IsDBNull(dr("SozialEmpfJN")) Then
                        SozialEmpfJN = "0"
                    Else
                        ' SozialEmpfJN uses the J rule, while HeimJN next to it uses the inverted
                        ' N rule.
                        SozialEmpfJN = RemoveLineBreaks(dr("SozialEmpfJN"))
                        If SozialEmpfJN = "J" Then SozialEmpfJN = "1" Else SozialEmpfJN = "0"
                    End If
                Catch ex As Exception
                    SozialEmpfJN = "0"
                End Try
                objWriter.Write(SozialEmpfJN & "~")

                Try
                    If IsDBNull(dr("HeimJN")) Then
                        HeimJN = "0"
                    Else
                        HeimJN = RemoveLineBreaks(dr("HeimJN"))
                        If HeimJN = "N" Then HeimJN = "0" Else HeimJN = "1"
                    End If
                Catch ex As Exception
                    HeimJN = "0"
                End Try
                objWriter.Write(HeimJN & "~")

                Try
                    If IsDBNull(dr("RealschuleJN")) Then
                        Realschulabschluss = "0"
                    Else
                        ' RealschuleJN uses the J rule after RemoveLineBreaks.
                        Realschulabschluss = RemoveLineBreaks(dr("RealschuleJN"))
                        If Realschulabschluss = "J" Then Realschulabschluss = "1" Else Realschulabschluss = "0"
                    End If
                Catch ex As Exception
                    Realschulabschluss = "0"
                End Try
                objWriter.Write(Realschulabschluss & "~")

                Try
                    ' LetzteBesKlasse is copied as text, so it is not matched against the class
                    ' names used for the first field.
                    If IsDBNull(dr("LetzteBesKlasse")) Then LetzteBesKlasse = "" Else LetzteBesKlasse = RemoveLineBreaks(dr("LetzteBesKlasse"))
                Catch ex As Exception
                    LetzteBesKlasse = ""
                End Try
                objWriter.Write(LetzteBesKlasse & "~")

                Try
                    If IsDBNull(dr("UnzurDeutschJN")) Then
                        UnzurDeutschJN = "0"
                    Else
                        ' UnzurDeutschJN follows the J rule, so only an exact "J" gives 1.
                        UnzurDeutschJN = RemoveLineBreaks(dr("UnzurDeutschJN"))
                        If UnzurDeutschJN = "J" Then UnzurDeutschJN = "1" Else UnzurDeutschJN = "0"
                    End If
                Catch ex As Exception
                    UnzurDeutschJN = "0"
                End Try
                objWriter.Write(UnzurDeutschJN & "~")

                Try
                    ' VtNr defaults to "0" rather than empty, like the other numeric identifiers.
                    If IsDBNull(dr("VtNr")) Then VtNr = "0" Else VtNr = RemoveLineBreaks(dr("VtNr"))
                Catch ex As Exception
                    VtNr = "0"
                End Try
                objWriter.Write(VtNr & "~")

                Try
                    ' ErrBildAbschlus is free text with an empty default.
                    If IsDBNull(dr("ErrBildAbschlus")) Then ErrBildAbschlus = "" Else ErrBildAbschlus = RemoveLineBreaks(dr("ErrBildAbschlus"))
                Catch ex As Exception
                    ErrBildAbschlus = ""
                End Try
                objWriter.Write(ErrBildAbschlus & "~")

                Try
                    If IsDBNull(dr("EinwanderDatum")) Then
                        EinwandererJahr = ""
                    Else
                        ' There is no IsDate check here. A value that CDate cannot convert throws,
                        ' and the Catch writes an empty field, which is the same result as the
                        ' IsDate branches give.
                        EinwandererJahr = Format(CDate(dr("EinwanderDatum")), "dd.MM.yyyy")
                    End If
                Catch ex As Exception
                    EinwandererJahr = ""
                End Try
                objWriter.Write(EinwandererJahr & "~")

                Try
                    If IsDBNull(dr("DatumRelAbmeld")) Then
                        DatumRelAbmeld = ""
                    Else
                        ' DatumRelAbmeld has no IsDate check, like EinwanderDatum, so a value
                        ' CDate rejects ends in the Catch and is written empty.
                        DatumRelAbmeld = Format(CDate(dr("DatumRelAbmeld")), "dd.MM.yyyy")
                    End If
                Catch ex As Exception
                    DatumRelAbmeld = ""
                End Try
                objWriter.Write(DatumRelAbmeld & "~")

                Try
                    If IsDBNull(dr("GastschuelerJN")) Then
                        Gastschuel = "0"
                    Else
                        ' GastschuelerJN follows the J rule after RemoveLineBreaks.
                        Gastschuel = RemoveLineBreaks(dr("GastschuelerJN"))
                        If Gastschuel = "J" Then Gastschuel = "1" Else Gastschuel = "0"
                    End If
                Catch ex As Exception
                    Gastschuel = "0"
                End Try
                objWriter.Write(Gastschuel & "~")

                Try
                    If IsDBNull(dr("ZugKZ")) Then
                        ZugKZ = ""
                    Else
                        ' ZugKZ is mapped through list 64 on its first non-null value, like the
                        ' other value lists. A null writes an empty field without setting up the
                        ' list.
                        If m_WL_Mapper.CheckWLInitialised(64) = False Then GetWertelisteMapperInit(dsExcel, 64, "ZugKZ", "WL_SCHLUESSEL")
                        ZugKZ = m_WL_Mapper.GetMappendValueForWL(RemoveLineBreaks(dr("ZugKZ")), 64)
                    End If
                Catch ex As Exception
                    ZugKZ = ""
                End Try
                objWriter.Write(ZugKZ & "~")

                Try
                    ' PrivatEMail and GeburtsKreis are plain text with empty defaults.
                    If IsDBNull(dr("PrivatEMail")) Then PrivEMail = "" Else PrivEMail = RemoveLineBreaks(dr("PrivatEMail"))
                Catch ex As Exception
                    PrivEMail = ""
                End Try
                objWriter.Write(PrivEMail & "~")

                Try
                    If IsDBNull(dr("GeburtsKreis")) Then GebKreis = "" Else GebKreis = RemoveLineBreaks(dr("GeburtsKreis"))
                Catch ex As Exception
                    GebKreis = ""
                End Try
                objWriter.Write(GebKreis & "~")

                Try
                    ' The person-2 block is written before the person-1 block. Person 1 reads the
                    ' columns without a suffix (NameBezPers and so on), apart from eMailBezPers1,
                    ' LandOrtBP1, NationKZBP1, AnredeBezPers1, TitelBezPers1, OrtsteilBP1 and
                    ' EStatIDBP1.
                    If IsDBNull(dr("NameBezPers2")) Then NameBezPers2 = "" Else NameBezPers2 = RemoveLineBreaks(dr("NameBezPers2"))
                Catch ex As Exception
                    NameBezPers2 = ""
                End Try
                objWriter.Write(NameBezPers2 & "~")

                Try
                    ' The person-2 name, first name and status come from columns with the suffix
                    ' 2, and each defaults to empty.
                    If IsDBNull(dr("VNameBezPers2")) Then VNameBezPers2 = "" Else VNameBezPers2 = RemoveLineBreaks(dr("VNameBezPers2"))
                Catch ex As Exception
                    VNameBezPers2 = ""
                End Try
                objWriter.Write(VNameBezPers2 & "~")

                Try
                    If IsDBNull(dr("StatusBezPers2")) Then StatusBezPers2 = "" Else StatusBezPers2 = RemoveLineBreaks(dr("StatusBezPers2"))
                Catch ex As Exception
                    StatusBezPers2 = ""
                End Try
                objWriter.Write(StatusBezPers2 & "~")


                Try
                    If IsDBNull(dr("StrasseBezPers2")) Then
                        StraheBezPers2 = ""
                        StrabeHausNRBezPers2 = ""
                    Else
                        ' The person-2 street follows the student's pattern: HausNr receives the
                        ' raw street, then both parts pass through RemoveLineBreaks. On failure
                        ' only the street is cleared.
                        StraheBezPers2 = dr("StrasseBezPers2")
                        StrabeHausNRBezPers2 = HausNr(StraheBezPers2)
                        StraheBezPers2 = RemoveLineBreaks(StraheBezPers2)
                        StrabeHausNRBezPers2 = RemoveLineBreaks(StrabeHausNRBezPers2)
                    End If
                Catch ex As Exception
                    StraheBezPers2 = ""
                End Try
                objWriter.Write(StraheBezPers2 & "~" & StrabeHausNRBezPers2 & "~")


                Try
                    ' Postcode and town of person 2 are plain text with empty defaults.
                    If IsDBNull(dr("PLZBezPers2")) Then PLZBezPers2 = "" Else PLZBezPers2 = RemoveLineBreaks(dr("PLZBezPers2"))
                Catch ex As Exception
                    PLZBezPers2 = ""
                End Try

                objWriter.Write(PLZBezPers2 & "~")

                Try
                    If IsDBNull(dr("OrtBezPers2")) Then OrtBezPers2 = "" Else OrtBezPers2 = RemoveLineBreaks(dr("OrtBezPers2"))
                Catch ex As Exception
                    OrtBezPers2 = ""
                End Try
                objWriter.Write(OrtBezPers2 & "~")

                Try
                    ' The empty strings on both sides leave the value unchanged, so the field
                    ' holds exactly what RemoveLineBreaks returns. The same applies to the other
                    ' phone, fax, mobile and e-mail fields.
                    If IsDBNull(dr("TelefonBezPers2")) Then TelefonBezPers2 = "" Else TelefonBezPers2 = "" & RemoveLineBreaks(dr("TelefonBezPers2")) & ""
                Catch ex As Exception
                    TelefonBezPers2 = ""
                End Try
                objWriter.Write(TelefonBezPers2 & "~")

                Try
                    If IsDBNull(dr("TelefaxBezPers2")) Then TelefaxBezPers2 = "" Else TelefaxBezPers2 = "" & RemoveLineBreaks(dr("TelefaxBezPers2")) & ""
                Catch ex As Exception
                    TelefaxBezPers2 = ""
                End Try
                objWriter.Write(TelefaxBezPers2 & "~")
                Try
                    ' The mobile number of person 2 comes from MobilTelBezPers2, not from a column
                    ' named like the variable.
                    If IsDBNull(dr("MobilTelBezPers2")) Then MobilBezPers2 = "" Else MobilBezPers2 = "" & RemoveLineBreaks(dr("MobilTelBezPers2")) & ""
                Catch ex As Exception
                    MobilBezPers2 = ""
                End Try

                objWriter.Write(MobilBezPers2 & "~")

                Try
                    ' Person 2's e-mail column carries the suffix 2, like the rest of this block.
                    If IsDBNull(dr("eMailBezPers2")) Then eMailBezPers2 = "" Else eMailBezPers2 = "" & RemoveLineBreaks(dr("eMailBezPers2")) & ""
                Catch ex As Exception
                    eMailBezPers2 = ""
                End Try
                objWriter.Write(eMailBezPers2 & "~")

                Try
                    ' This reads the same BundLand column as the student's field. The person-1
                    ' block below reads it again, so the value appears three times on each line.
                    If IsDBNull(dr("BundLand")) Then BundLand2 = "" Else BundLand2 = RemoveLineBreaks(dr("BundLand"))
                Catch ex As Exception
                    BundLand2 = ""
                End Try

                objWriter.Write(BundLand2 & "~")

                Try
                    ' LandOrtBP2 is plain text and is written between the repeated BundLand value
                    ' and the person-2 nationality.
                    If IsDBNull(dr("LandOrtBP2")) Then LandOrtBP2 = "" Else LandOrtBP2 = RemoveLineBreaks(dr("LandOrtBP2"))
                Catch ex As Exception
                    LandOrtBP2 = ""
                End Try
                objWriter.Write(LandOrtBP2 & "~")

                Try
                    ' The related persons' nationality defaults to "000", unlike the student's
                    ' nationality fields, which default to "0".
                    If IsDBNull(dr("NationKZBP2")) Then NationKZBP2 = "000" Else NationKZBP2 = RemoveLineBreaks(dr("NationKZBP2"))
                Catch ex As Exception
                    NationKZBP2 = "000"
                End Try
                objWriter.Write(NationKZBP2 & "~")

                Try
                    ' The salutation of person 2 is plain text, and a null gives an empty field.
                    If IsDBNull(dr("AnredeBezPers2")) Then AnredeBezPers2 = "" Else AnredeBezPers2 = RemoveLineBreaks(dr("AnredeBezPers2"))
                Catch ex As Exception
                    AnredeBezPers2 = ""
                End Try
                objWriter.Write(AnredeBezPers2 & "~")

                Try
                    ' This field has no IsDBNull test. What a null yields depends on
                    ' RemoveLineBreaks, and any exception it raises gives an empty field through
                    ' the Catch.
                    TitelBezPers2 = RemoveLineBreaks(dr("TitelBezPers2"))
                Catch ex As Exception
                    TitelBezPers2 = ""
                End Try
                objWriter.Write(TitelBezPers2 & "~")

                Try
                    ' There is no null check. CDate fails on DBNull, so a missing birth date ends
                    ' in the Catch and writes an empty field.
                    Geburtsdatum = Format(CDate(dr("Geburtsdatum")), "dd.MM.yyyy")
                Catch ex As Exception
                    Geburtsdatum = ""
                End Try
                ' The student's birth date sits between the person-2 title and the person-2
                ' district, so its position, not its grouping, is what the importer relies on.
                objWriter.Write(Geburtsdatum & "~")

                Try
                    ' OrtsteilBP2 is plain text with an empty default.
                    If IsDBNull(dr("OrtsteilBP2")) Then OrtsteilBP2 = "" Else OrtsteilBP2 = RemoveLineBreaks(dr("OrtsteilBP2"))
                Catch ex As Exception
                    OrtsteilBP2 = ""
                End Try
                objWriter.Write(OrtsteilBP2 & "~")

                Try
                    ' The person-2 EStat and address ids default to "0", like the student's ids.
                    If IsDBNull(dr("EStatIDBP2")) Then EStatIDBP2 = "0" Else EStatIDBP2 = RemoveLineBreaks(dr("EStatIDBP2"))
                Catch ex As Exception
                    EStatIDBP2 = "0"
                End Try
                objWriter.Write(EStatIDBP2 & "~")

                Try
                    If IsDBNull(dr("ESAdresseIDBP2")) Then ESAdresseIDBP2 = "0" Else ESAdresseIDBP2 = RemoveLineBreaks(dr("ESAdresseIDBP2"))
                Catch ex As Exception
                    ESAdresseIDBP2 = "0"
                End Try
                objWriter.Write(ESAdresseIDBP2 & "~")

                Try
                    If IsDBNull(dr("GeschlBezPers2")) Then
                        GeschlBezPers2 = "0"
                    Else
                        GeschlBezPers2 = dr("GeschlBezPers2")
                        ' For the related persons the test runs the other way round from the
                        ' student's: only "W" gives 1. A blank or unknown value therefore gives 0
                        ' here, whereas for the student it gives 1.
                        If GeschlBezPers2 = "W" Then GeschlBezPers2 = "1" Else GeschlBezPers2 = "0"
                    End If
                Catch ex As Exception
                    GeschlBezPers2 = "0"
                End Try
                objWriter.Write(GeschlBezPers2 & "~")

                Try
                    ' The custody flag of person 2 is compared raw, without RemoveLineBreaks. Only
                    ' an exact "J" gives 1.
                    If IsDBNull(dr("BP2SorgeRechtJN")) Then
                        BP2SorgJN = "0"
                    Else
                        BP2SorgJN = dr("BP2SorgeRechtJN")
                        If BP2SorgJN = "J" Then BP2SorgJN = "1" Else BP2SorgJN = "0"
                    End If
                Catch ex As Exception
                    BP2SorgJN = "0"
                End Try
                objWriter.Write(BP2SorgJN & "~")

                Try
                    ' Person 1's name, first name and status come from the unsuffixed columns
                    ' NameBezPers, VNameBezPers and StatusBezPers.
                    If IsDBNull(dr("NameBezPers")) Then NameBezPers1 = "" Else NameBezPers1 = RemoveLineBreaks(dr("NameBezPers"))
                Catch ex As Exception
                    NameBezPers1 = ""
                End Try
                objWriter.Write(NameBezPers1 & "~")

                Try
                    If IsDBNull(dr("VNameBezPers")) Then VNameBezPers1 = "" Else VNameBezPers1 = RemoveLineBreaks(dr("VNameBezPers"))
                Catch ex As Exception
                    VNameBezPers1 = ""
                End Try
                objWriter.Write(VNameBezPers1 & "~")

                Try
                    If IsDBNull(dr("StatusBezPers")) Then StatusBezPers1 = "" Else StatusBezPers1 = RemoveLineBreaks(dr("StatusBezPers"))
                Catch ex As Exception
                    StatusBezPers1 = ""
                End Try
                objWriter.Write(StatusBezPers1 & "~")

                Try
                    If IsDBNull(dr("StrasseBezPers")) Then
                        StrabeHausNRBezPers1 = ""
                        StraheBezPers1 = ""
                    Else
                        ' In this block StrabeHausNRBezPers1 holds the street and StraheBezPers1
                        ' holds the HausNr result. The write below still outputs street first and
                        ' house number second, the same order as the student and person-2
                        ' addresses.
                        StrabeHausNRBezPers1 = dr("StrasseBezPers")
                        StraheBezPers1 = HausNr(StrabeHausNRBezPers1)
                        StrabeHausNRBezPers1 = RemoveLineBreaks(StrabeHausNRBezPers1)
                        StraheBezPers1 = RemoveLineBreaks(StraheBezPers1)
                    End If
                Catch ex As Exception
                    ' On failure only the street variable is cleared. The house number field is
                    ' still written in its usual place.
                    StrabeHausNRBezPers1 = ""
                End Try
                objWriter.Write(StrabeHausNRBezPers1 & "~" & StraheBezPers1 & "~")

                Try
                    ' Postcode and town of person 1 use the unsuffixed PLZBezPers and OrtBezPers
                    ' columns.
                    If IsDBNull(dr("PLZBezPers")) Then PLZBezPers1 = "" Else PLZBezPers1 = RemoveLineBreaks(dr("PLZBezPers"))
                Catch ex As Exception
                    PLZBezPers1 = ""
                End Try
                objWriter.Write(PLZBezPers1 & "~")

                Try
                    If IsDBNull(dr("OrtBezPers")) Then OrtBezPers1 = "" Else OrtBezPers1 = RemoveLineBreaks(dr("OrtBezPers"))
                Catch ex As Exception
                    OrtBezPers1 = ""
                End Try
                objWriter.Write(OrtBezPers1 & "~")

                Try
                    ' Phone, fax and mobile of person 1 read the unsuffixed columns, while the
                    ' e-mail below reads eMailBezPers1.
                    If IsDBNull(dr("TelefonBezPers")) Then TelefonBezPers1 = "" Else TelefonBezPers1 = "" & RemoveLineBreaks(dr("TelefonBezPers")) & ""
                Catch ex As Exception
                    TelefonBezPers1 = ""
                End Try
                objWriter.Write(TelefonBezPers1 & "~")

                Try
                    If IsDBNull(dr("TelefaxBezPers")) Then TelefaxBezPers1 = "" Else TelefaxBezPers1 = "" & RemoveLineBreaks(dr("TelefaxBezPers")) & ""
                Catch ex As Exception
                    TelefaxBezPers1 = ""
                End Try
                objWriter.Write(TelefaxBezPers1 & "~")
                Try
                    If IsDBNull(dr("MobilTelBezPers")) Then MobilBezPers1 = "" Else MobilBezPers1 = "" & RemoveLineBreaks(dr("MobilTelBezPers")) & ""
                Catch ex As Exception
                    MobilBezPers1 = ""
                End Try
                objWriter.Write(MobilBezPers1 & "~")

                Try
                    If IsDBNull(dr("eMailBezPers1")) Then eMailBezPers1 = "" Else eMailBezPers1 = "" & RemoveLineBreaks(dr("eMailBezPers1")) & ""
                Catch ex As Exception
                    eMailBezPers1 = ""
                End Try
                objWriter.Write(eMailBezPers1 & "~")

                Try
                    ' This is the third read of the student's BundLand column on the line, the
                    ' copy in the person-1 block.
                    If IsDBNull(dr("BundLand")) Then BundLand1 = "" Else BundLand1 = RemoveLineBreaks(dr("BundLand"))
                Catch ex As Exception
                    BundLand1 = ""
                End Try

                objWriter.Write(BundLand1 & "~")

                Try
                    ' From here the person-1 fields read columns with the suffix 1 or BP1, the
                    ' exceptions noted at the start of the person-2 block.
                    If IsDBNull(dr("LandOrtBP1")) Then LandOrtBP1 = "" Else LandOrtBP1 = RemoveLineBreaks(dr("LandOrtBP1"))
                Catch ex As Exception
                    LandOrtBP1 = ""
                End Try
                objWriter.Write(LandOrtBP1 & "~")

                Try
                    ' The person-1 nationality defaults to "000", like person 2's.
                    If IsDBNull(dr("NationKZBP1")) Then NationKZBP1 = "000" Else NationKZBP1 = RemoveLineBreaks(dr("NationKZBP1"))
                Catch ex As Exception
                    NationKZBP1 = "000"
                End Try
                objWriter.Write(NationKZBP1 & "~")

                Try
                    ' The salutation and title of person 1 each have a null check, unlike person
                    ' 2's title.
                    If IsDBNull(dr("AnredeBezPers1")) Then AnredeBezPers1 = "" Else AnredeBezPers1 = RemoveLineBreaks(dr("AnredeBezPers1"))
                Catch ex As Exception
                    AnredeBezPers1 = ""
                End Try
                objWriter.Write(AnredeBezPers1 & "~")

                Try
                    If IsDBNull(dr("TitelBezPers1")) Then TitelBezPers1 = "" Else TitelBezPers1 = RemoveLineBreaks(dr("TitelBezPers1"))
                Catch ex As Exception
                    TitelBezPers1 = ""
                End Try
                objWriter.Write(TitelBezPers1 & "~")

                Try
                    ' OrtsteilBP1 is plain text with an empty default.
                    If IsDBNull(dr("OrtsteilBP1")) Then OrtsteilBP1 = "" Else OrtsteilBP1 = RemoveLineBreaks(dr("OrtsteilBP1"))
                Catch ex As Exception
                    OrtsteilBP1 = ""
                End Try
                objWriter.Write(OrtsteilBP1 & "~")

                Try
                    ' The person-1 EStat and address ids default to "0".
                    If IsDBNull(dr("EStatIDBP1")) Then EStatIDBP1 = "0" Else EStatIDBP1 = RemoveLineBreaks(dr("EStatIDBP1"))
                Catch ex As Exception
                    EStatIDBP1 = "0"
                End Try
                objWriter.Write(EStatIDBP1 & "~")

                Try
                    If IsDBNull(dr("ESAdresseIDBP1")) Then ESAdresseIDBP1 = "0" Else ESAdresseIDBP1 = RemoveLineBreaks(dr("ESAdresseIDBP1"))
                Catch ex As Exception
                    ESAdresseIDBP1 = "0"
                End Try
                objWriter.Write(ESAdresseIDBP1 & "~")

                Try
                    If IsDBNull(dr("GeschlBezPers")) Then
                        GeschlBezPers1 = "0"
                    Else
                        ' Person 1's gender passes through RemoveLineBreaks before the "W" test,
                        ' whereas person 2's value is compared raw. In both cases only "W" gives
                        ' 1.
                        GeschlBezPers1 = RemoveLineBreaks(dr("GeschlBezPers"))
                        If GeschlBezPers1 = "W" Then GeschlBezPers1 = "1" Else GeschlBezPers1 = "0"
                    End If
                Catch ex As Exception
                    GeschlBezPers1 = "0"
                End Try
                objWriter.Write(GeschlBezPers1 & "~")

                Try
                    ' BP2SorgJN1 holds person 1's custody flag from BP1SorgeRechtJN and uses the J
                    ' rule after RemoveLineBreaks.
                    If IsDBNull(dr("BP1SorgeRechtJN")) Then
                        BP2SorgJN1 = "0"
                    Else
                        BP2SorgJN1 = RemoveLineBreaks(dr("BP1SorgeRechtJN"))
                        If BP2SorgJN1 = "J" Then BP2SorgJN1 = "1" Else BP2SorgJN1 = "0"
                    End If
                Catch ex As Exception
                    BP2SorgJN1 = "0"
                End Try
                objWriter.Write(BP2SorgJN1 & "~")

                Try
                    ' Jahrgang is copied as text with a "0" default, and it is the last field
                    ' before the religion field that ends the line.
                    If IsDBNull(dr("Jahrgang")) Then Jahrgang = "0" Else Jahrgang = RemoveLineBreaks(dr("Jahrgang"))
                Catch ex As Exception
                    Jahrgang = "0"
                End Try
                objWriter.Write(Jahrgang & "~")

                ' This last field has no Try of its own and no null check. A DBNull value gives an
                ' empty string through ToString, but a missing TeilnAmReligUnt column throws into
                ' the outer handler, which stops the export partway through this line. WriteLine
                ' ends every data line with a trailing "~" followed by the line break.
                objWriter.WriteLine(dr("TeilnAmReligUnt").ToString & "~")

                Try
                    ' A failure while writing this log entry is ignored, so it cannot stop the
                    ' export. The line for this row is already complete by this point.
                    lbxInfo.Items.Add(dr("SchuelerName") & " , " & dr("Vorname") & "  wurde hinzugefügt")
                Catch ex As Exception

                End Try
                ' The scroll runs outside the log Try, so it selects whatever entry is last, even
                ' when this row's entry could not be added.
                lbxInfo.SetSelected(lbxInfo.Items.Count - 1, True)
                ' Reaching this point means the row's line was finished with WriteLine, so x
                ' counts complete output lines plus its starting value of 1.
                x = x + 1
            Next
            ' The writer is closed before laufbahn runs, so Schueler.txt or Schueler_Archiv.txt is
            ' complete on disk even if the career export then fails.
            objWriter.Close()
            ' The career data is exported only after all student rows have been written without a
            ' cancel or an error.
            laufbahn(dsExportLaufbahn)



            ' The same completion message is shown for both the archive export and the
            ' current-student export.
            lbxInfo.Items.Add("*****Der Export der Schüler wurde abgeschlossen*****")
            ' The list is scrolled to the completion message, the last entry added on the normal
            ' path.
            lbxInfo.SetSelected(lbxInfo.Items.Count - 1, True)

        Catch ex As Exception
            ' If the error comes from laufbahn, the writer was already closed after the loop, and
            ' calling Close again on a closed StreamWriter does not throw.
            If Not objWriter Is Nothing Then objWriter.Close()
            ' The exception text is shown to the user and passed unchanged to InfoProtokoll, so
            ' the message box and the log carry the same wording.
            MessageBox.Show("Es ist ein Fehler beim Schüler Export aufgetreten." & vbCrLf & ex.Message)
            ' Errors in this export are written through InfoProtokoll, while the room export
            ' reports a missing table through FehlerProtokoll.
            InfoProtokoll("Es ist ein Fehler beim Schüler Export aufgetreten." & vbCrLf & ex.Message)
        End Try
    End Sub


#End Region

End Class
