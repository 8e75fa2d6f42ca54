' Exports class records into the tilde-separated text file Klasse.txt when the class, department
' and room import files are present under the "\d" folder of m_Steuerung.GetMerkerSplan(). The
' button handler loads those files through popIT into m_dsKlasse and local DataSets. It writes the
' output of WriteDefKlassen first, then one line per class row of m_dsKlasse. Each field is
' normalised with RemoveLineBreaks and may be mapped through GetAbteilung, GetFolgeklasseID or the
' value-list mapper m_WL_Mapper. Progress goes to ToolStripProgressBar1 and lbxInfo, and the loop
' can be cancelled between rows through the btnAbbrechen caption.
Imports System.IO

Partial Public Class MasterForm
    Inherits System.Windows.Forms.Form

    Private Sub btnIMPKlassen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnIMPKlassen.Click
        Dim i As Integer

        activateForm(False)

        Dim strRoot As String
        strRoot = GetRoot()

        ' prüfe ob datenimport schon gemacht worden ist.
        If System.IO.File.Exists(m_Steuerung.GetMerkerSplan() + "\d\KLASSEN.SBF") = True And System.IO.File.Exists(m_Steuerung.GetMerkerSplan() + "\d\ABTEIL.SBF") = True And System.IO.File.Exists(m_Steuerung.GetMerkerSplan() + "\d\RAUM.SBF") = True Then

            ' Reached only when all three .SBF files exist. If any is missing, the Else branch
            ' shows its message instead and no output file is touched.
            Dim prj_Abteil As DataSet
            Dim prj_Raum As DataSet

            prj_Abteil = New DataSet
            prj_Raum = New DataSet

            ' The load names are built from character codes and passed to popIT. Copy yields a
            ' table that belongs to no DataSet, which Tables.Add requires, so the returned table
            ' can be added regardless of its owner.
            m_dsKlasse.Tables.Add(popIT(Chr(75) + Chr(76) + Chr(65) + Chr(83) + Chr(83) + Chr(69) + Chr(78) + Chr(46) + Chr(83) + Chr(66) + Chr(70)).Copy)
            prj_Abteil.Tables.Add(popIT(Chr(65) + Chr(66) + Chr(84) + Chr(69) + Chr(73) + Chr(76) + Chr(46) + Chr(83) + Chr(66) + Chr(70)).Copy)

            prj_Raum.Tables.Add(popIT(Chr(82) + Chr(65) + Chr(85) + Chr(77) + Chr(46) + Chr(83) + Chr(66) + Chr(70)).Copy)

            ' Export goes on only when m_dsKlasse holds exactly one table after the add. Otherwise
            ' the sub returns before Klasse.txt is created, so no empty file is left behind.
            If m_dsKlasse.Tables.Count <> 1 Then

                MessageBox.Show("Keine Klassendaten für einen Export vorhanden")
                Exit Sub

            End If

            ' The file name is appended to the GetRoot() string without a separator, so that
            ' string must already end in one. File.CreateText overwrites any existing Klasse.txt.
            Dim writer_new_Klasse As StreamWriter = File.CreateText(GetRoot() + "Klasse.txt")

            ' WriteDefKlassen gets the writer before any class row, so whatever it writes comes
            ' before the data lines.
            WriteDefKlassen(writer_new_Klasse)

            lbxInfo.Items.Add("*****" + "Der Export der Klassen wurde gestartet" + "*****")
            lbxInfo.SetSelected(lbxInfo.Items.Count - 1, True)

            Try
                ' With zero rows, Maximum would be -1, and ProgressBar rejects negative values
                ' with an exception. The Catch then falls back to 10. Example: 5 rows give Maximum
                ' 4.
                ToolStripProgressBar1.Maximum = m_dsKlasse.Tables(0).Rows.Count - 1
            Catch ex As Exception
                ToolStripProgressBar1.Maximum = 10
            End Try

            ToolStripProgressBar1.Step = 1
            ToolStripProgressBar1.Value = 0

            Dim row As DataRow

            For Each row In m_dsKlasse.Tables(0).Rows
                ' DoEvents lets pending UI events run between rows, including any that change the
                ' cancel button's caption, which is checked right after.
                Application.DoEvents()

                ' Cancellation is detected only by the caption matching "abbrechen...." exactly.
                ' It is checked once per row, so the row being written always finishes first.
                If btnAbbrechen.Text = "abbrechen...." Then
                    ToolStripProgressBar1.Value = 0

                    lbxInfo.Items.Add("*****" + "Der Export der Klassen wurde " + "abgebrochen" + "*****")
                    lbxInfo.SetSelected(lbxInfo.Items.Count - 1, True)

                    ' Closing flushes the rows written so far, so a cancelled run leaves a partial
                    ' Klasse.txt rather than an empty or locked one.
                    writer_new_Klasse.Close()

                    Exit Sub

                End If

                ' The step runs before the row is processed. PerformStep stops at Maximum, so with
                ' 5 rows (Maximum 4) the fifth step leaves the bar at 4.
                Me.ToolStripProgressBar1.PerformStep()

                Dim strKlId_NR As String
                Dim strsql As String
                Dim strsql_Schulstelle As String

                Dim strtblKlasse As String
                Dim strbolSchulart As String
                Dim strintAnzahlKinder As String
                Dim strDefFestraum As String
                Dim strHk As String
                Dim strKopplStunden As String
                Dim strSchienenNr As String
                Dim strMinSchnitt As String

                Dim strDatGueltVon As String
                Dim strDatGueltBis As String
                Dim strLOKLNRSTRKUERZEL As String
                Dim str_Kursart_LO_NR As String
                Dim str_KLKOPPL_LO_NR As String
                Dim str_FK_LO_NR As String

                Dim str_KL_NR As String
                Dim strLO_Fachklasse_Schule_1_2 As String

                Dim strLeh1 As String
                Dim strLeh2 As String
                Dim str_LEH1_NR As String
                Dim str_LEH2_NR As String

                Dim strbl_leer As String
                Dim str_GS_LO_NR As String

                Dim str_SL_Abteilung As String
                Dim str_SL_Bildungsgang As String

                Dim strSG_LO_NR As String
                Dim strLO_Klasse_Schule_1_2 As String
                Dim strLO_int_Klasseladung_Nr As String

                Dim intSchulNr As Integer

                ' Every field below has its own Try that substitutes a default, so only errors
                ' outside those blocks reach the outer Catch. These show a message box and
                ' continue with the next row.
                Try

                    ' A DBNull KlassenKZ makes CStr throw here, before any field is written. The
                    ' outer Catch then skips the whole row, so no partial line is produced. The
                    ' key is also the fallback for InterneBez further down.
                    strKlId_NR = MyClass.RemoveLineBreaks(CStr(row("KlassenKZ")))

                    ' A local declared without an initializer inside a VB loop body keeps its
                    ' value from the previous iteration. Resetting these strings stops a value
                    ' from one class leaking into the next.
                    strsql = ""
                    str_GS_LO_NR = ""
                    str_KL_NR = ""
                    strbl_leer = ""
                    strLO_Fachklasse_Schule_1_2 = ""
                    strKopplStunden = ""
                    strSchienenNr = ""
                    strLO_Klasse_Schule_1_2 = ""
                    strbolSchulart = ""
                    strLOKLNRSTRKUERZEL = ""
                    str_SL_Bildungsgang = ""
                    strDatGueltVon = ""
                    strDatGueltBis = ""
                    strLO_int_Klasseladung_Nr = ""
                    str_SL_Abteilung = ""
                    strintAnzahlKinder = ""
                    strtblKlasse = ""

                    strbolSchulart = "-"

                    Try
                        ' VzTzBlock codes V, T, B and A become German words. Any other code is
                        ' written unchanged, and a null or failing read gives an empty field.
                        If IsDBNull(row("VzTzBlock")) Then
                            strtblKlasse = ""
                        Else
                            Select Case row("VzTzBlock")
                                Case "V"
                                    strtblKlasse = "Vollzeit"
                                Case "T"
                                    strtblKlasse = "Teilzeit"
                                Case "B"
                                    strtblKlasse = "Blockunterricht"
                                Case "A"
                                    strtblKlasse = "Austausch"
                                Case Else
                                    strtblKlasse = row("VzTzBlock").ToString
                            End Select

                        End If
                    Catch
                        strtblKlasse = ""
                    End Try

                    ' The order of the Write calls fixes the column order of each line. Every
                    ' field is followed by "~", including the last one.
                    writer_new_Klasse.Write(strtblKlasse + "~")

                    Try
                        ' The second field is the raw RaumNr text, or empty when null.
                        If IsDBNull(row("RaumNr")) Then
                            strintAnzahlKinder = ""
                        Else
                            strintAnzahlKinder = row("RaumNr").ToString
                        End If

                    Catch
                        strintAnzahlKinder = ""
                    End Try

                    writer_new_Klasse.Write(strintAnzahlKinder + "~")

                    Try
                        ' The department field is filled only when
                        ' m_Steuerung.m_merkerAssi4.blAbteilung is True. GetAbteilung then
                        ' resolves AbtNr against the department table loaded into prj_Abteil. In
                        ' every other case the field stays empty.
                        If m_Steuerung.m_merkerAssi4.blAbteilung = True Then
                            If IsDBNull(row("AbtNr")) Then
                                str_SL_Abteilung = ""
                            Else

                                str_SL_Abteilung = GetAbteilung(prj_Abteil, row("AbtNr").ToString)

                            End If
                        Else
                            str_SL_Abteilung = ""
                        End If
                    Catch
                        str_SL_Abteilung = ""
                    End Try
                    writer_new_Klasse.Write(str_SL_Abteilung + "~")

                    Try
                        If IsDBNull(row("FolgeKlasse")) Then
                            str_SL_Bildungsgang = ""
                        Else

                            ' FolgeKlasse is stripped of line breaks and resolved through
                            ' GetFolgeklasseID. A null value or any exception during lookup writes
                            ' an empty field.
                            str_SL_Bildungsgang = GetFolgeklasseID(MyClass.RemoveLineBreaks(row("FolgeKlasse")))
                        End If
                    Catch
                        str_SL_Bildungsgang = ""
                    End Try
                    writer_new_Klasse.Write(str_SL_Bildungsgang + "~")

                    Try
                        If IsDBNull(row("SchulArtKZ")) Then
                            ' Unlike most text fields, SchulArtKZ defaults to "0" rather than an
                            ' empty string, both for null and on error.
                            str_GS_LO_NR = "0"
                        Else

                            str_GS_LO_NR = MyClass.RemoveLineBreaks(row("SchulArtKZ"))

                        End If

                    Catch
                        str_GS_LO_NR = "0"
                    End Try
                    writer_new_Klasse.Write(str_GS_LO_NR + "~")

                    Try
                        If IsDBNull(row("TageBuchNr")) Then
                            strLO_int_Klasseladung_Nr = ""
                        Else

                            strLO_int_Klasseladung_Nr = MyClass.RemoveLineBreaks(row("TageBuchNr"))

                        End If

                    Catch
                        strLO_int_Klasseladung_Nr = ""
                    End Try
                    writer_new_Klasse.Write(strLO_int_Klasseladung_Nr + "~")

                    Try
                        If IsDBNull(row("InterneBez")) Then
                            ' InterneBez falls back to the class key read from KlassenKZ, so this
                            ' field is never empty as long as that key is.
                            strLOKLNRSTRKUERZEL = strKlId_NR
                        Else

                            strLOKLNRSTRKUERZEL = MyClass.RemoveLineBreaks(row("InterneBez"))

                        End If
                    Catch
                        strLOKLNRSTRKUERZEL = strKlId_NR
                    End Try

                    writer_new_Klasse.Write(strLOKLNRSTRKUERZEL + "~")

                    Try
                        If IsDBNull(row("ParaKlassenNr")) Then
                            ' ParaKlassenNr is written as "0" when null or unreadable.
                            str_KL_NR = "0"
                        Else
                            str_KL_NR = MyClass.RemoveLineBreaks(row("ParaKlassenNr"))

                        End If

                    Catch
                        str_KL_NR = "0"
                    End Try

                    writer_new_Klasse.Write(str_KL_NR + "~")

                    Try
                        ' The J/N flags here and below follow one pattern: only an exact "J" gives
                        ' "1". Any other text, a null or an error gives "0", so "j" or "Ja" also
                        ' become "0".
                        If IsDBNull(row("IntegrKlasseJN")) Then
                            strbl_leer = "0"
                        Else
                            strbl_leer = MyClass.RemoveLineBreaks(row("IntegrKlasseJN"))
                            If strbl_leer = "J" Then
                                strbl_leer = "1"
                            Else
                                strbl_leer = "0"
                            End If
                        End If
                    Catch
                        strbl_leer = "0"
                    End Try

                    writer_new_Klasse.Write(strbl_leer + "~")

                    Try
                        If IsDBNull(row("IstPlanKlasseJN")) Then
                            strLO_Fachklasse_Schule_1_2 = "0"
                        Else
                            strLO_Fachklasse_Schule_1_2 = MyClass.RemoveLineBreaks(row("IstPlanKlasseJN"))
                            If strLO_Fachklasse_Schule_1_2 = "J" Then
                                strLO_Fachklasse_Schule_1_2 = "1"
                            Else
                                strLO_Fachklasse_Schule_1_2 = "0"
                            End If
                        End If
                    Catch
                        strLO_Fachklasse_Schule_1_2 = "0"
                    End Try

                    writer_new_Klasse.Write(strLO_Fachklasse_Schule_1_2 + "~")

                    Try
                        If IsDBNull(row("PlanKlasseBez")) Then
                            strKopplStunden = ""
                        Else
                            ' PlanKlasseBez is copied as text after line-break removal, and is
                            ' empty when null.
                            strKopplStunden = MyClass.RemoveLineBreaks(row("PlanKlasseBez"))

                        End If
                    Catch
                        strKopplStunden = ""
                    End Try
                    writer_new_Klasse.Write(strKopplStunden + "~")

                    Try
                        If IsDBNull(row("Bemerkung")) Then
                            strSchienenNr = ""
                        Else
                            ' Bemerkung is stripped of line breaks, which keeps a multi-line
                            ' remark from splitting the class record across several output lines.
                            strSchienenNr = MyClass.RemoveLineBreaks(row("Bemerkung"))
                        End If
                    Catch
                        strSchienenNr = ""
                    End Try
                    writer_new_Klasse.Write(strSchienenNr + "~")

                    Try
                        If IsDBNull(row("AnzUWochen")) Then
                            strLO_Klasse_Schule_1_2 = "0"
                        Else
                            ' AnzUWochen is written as given, with "0" for null or on error.
                            strLO_Klasse_Schule_1_2 = MyClass.RemoveLineBreaks(row("AnzUWochen"))

                        End If
                    Catch
                        strLO_Klasse_Schule_1_2 = "0"
                    End Try

                    writer_new_Klasse.Write(strLO_Klasse_Schule_1_2 + "~")

                    Try
                        If IsDBNull(row("OberstufeJN")) Then
                            strDefFestraum = "0"
                        Else
                            strDefFestraum = MyClass.RemoveLineBreaks(row("OberstufeJN"))
                            If strDefFestraum = "J" Then
                                strDefFestraum = "1"
                            Else
                                strDefFestraum = "0"
                            End If
                        End If
                    Catch
                        strDefFestraum = "0"
                    End Try

                    writer_new_Klasse.Write(strDefFestraum + "~")

                    Try
                        If IsDBNull(row("KLLehrerKZ")) Then
                            strLeh1 = ""
                        Else
                            strLeh1 = MyClass.RemoveLineBreaks(CStr(row("KLLehrerKZ")))
                        End If
                    Catch
                        strLeh1 = ""
                    End Try

                    writer_new_Klasse.Write(strLeh1 + "~")

                    Try
                        If IsDBNull(row("KLLehrerKZ2")) Then
                            strLeh2 = ""
                        Else
                            strLeh2 = MyClass.RemoveLineBreaks(CStr(row("KLLehrerKZ2")))
                        End If
                    Catch
                        strLeh2 = ""
                    End Try

                    writer_new_Klasse.Write(strLeh2 + "~")

                    Try
                        If IsDBNull(row("AussenstelleJN")) Then
                            strHk = "0"

                        Else
                            strHk = MyClass.RemoveLineBreaks(row("AussenstelleJN"))
                            If strHk = "J" Then
                                strHk = "1"
                            Else
                                strHk = "0"
                            End If
                        End If

                    Catch
                        strHk = "0"
                    End Try

                    writer_new_Klasse.Write(strHk + "~")

                    Try
                        If IsDBNull(row("Jahrgang")) Then
                            ' Jahrgang is written as given, with "0" as the default.
                            strMinSchnitt = "0"
                        Else
                            strMinSchnitt = MyClass.RemoveLineBreaks(row("Jahrgang"))
                        End If

                    Catch
                        strMinSchnitt = "0"
                    End Try

                    writer_new_Klasse.Write(strMinSchnitt + "~")

                    ' gerde historikfeld und nicht zu gebrauchen
                    Try
                        If IsDBNull(row("AktivVon")) Then
                            strDatGueltVon = Format(CDate(row("AktivVon")), "dd.MM.yyyy")
                        Else
                            strDatGueltVon = ""
                        End If
                    Catch
                        strDatGueltVon = ""
                    End Try

                    writer_new_Klasse.Write(strDatGueltVon.ToString + "~")

                    Try
                        If IsDBNull(row("AktivBis")) Then
                            strDatGueltBis = Format(CDate(row("datAktivBis")), "dd.MM.yyyy")
                        Else
                            strDatGueltBis = ""
                        End If
                    Catch
                        strDatGueltBis = ""
                    End Try

                    writer_new_Klasse.Write(strDatGueltBis.ToString + "~")

                    Try
                        If IsDBNull(row("ES_BSST_ESID")) Then
                            str_Kursart_LO_NR = "0"
                        Else
                            str_Kursart_LO_NR = "0"
                        End If

                    Catch
                        str_Kursart_LO_NR = "0"
                    End Try

                    writer_new_Klasse.Write(str_Kursart_LO_NR + "~")

                    Try
                        If IsDBNull(row("KlassenArt")) Then
                            str_KLKOPPL_LO_NR = "0"
                        Else
                            str_KLKOPPL_LO_NR = MyClass.RemoveLineBreaks(row("KlassenArt"))
                            ' The mapper for value list 24 is set up lazily from the KlassenArt
                            ' column of m_dsKlasse on the first non-null KlassenArt. Later rows
                            ' reuse it, because CheckWLInitialised then returns True.
                            If m_WL_Mapper.CheckWLInitialised(24) = False Then
                                GetWertelisteMapperInit(m_dsKlasse, CStr(24), "KlassenArt", "WL_WERTELISTE_ID")
                            End If

                            ' The raw KlassenArt text is replaced by the mapped value. If setup or
                            ' mapping throws, the Catch writes "0".
                            str_KLKOPPL_LO_NR = m_WL_Mapper.GetMappendValueForWL(str_KLKOPPL_LO_NR, 24)

                        End If
                    Catch
                        str_KLKOPPL_LO_NR = "0"
                    End Try

                    writer_new_Klasse.Write(str_KLKOPPL_LO_NR + "~")

                    Try
                        If IsDBNull(row("BeiListIgnorJN")) Then
                            str_FK_LO_NR = "0"
                        Else

                            ' This flag is reversed compared with the others: "J" gives "0" and
                            ' any other non-null text gives "1". For example, "N" writes "1". A
                            ' null value or an error gives "0".
                            str_FK_LO_NR = MyClass.RemoveLineBreaks(row("BeiListIgnorJN"))
                            If str_FK_LO_NR = "J" Then
                                str_FK_LO_NR = "0"
                            Else
                                str_FK_LO_NR = "1"
                            End If

                        End If
                    Catch
                        str_FK_LO_NR = "0"
                    End Try

                    ' WriteLine ends the record, so each class that gets past its key read yields
                    ' exactly one line of 23 fields, each terminated by "~".
                    writer_new_Klasse.WriteLine(str_FK_LO_NR + "~")

                    strsql = "Select * from LEHRER where LEH_Kuerzel='" & strLeh1 & "'"
                    str_LEH1_NR = "0"
                    str_LEH1_NR = strLeh1

                    strsql = "Select * from LEHRER where LEH_Kuerzel='" & strLeh2 & "'"
                    str_LEH2_NR = "0"
                    str_LEH2_NR = strLeh2

                    strSG_LO_NR = "0"

                    Try
                        Dim table_Check_Parent As DataTable
                        table_Check_Parent = m_DS_Referenzlisten.Tables("SVN_SD_Bildungsgang")

                        Dim Bemerkungsrow As DataRow

                        For Each Bemerkungsrow In table_Check_Parent.Rows

                            If Bemerkungsrow("BDG_SCHLUESSEL") = str_GS_LO_NR Or Bemerkungsrow("BDG_KUERZEL") = str_GS_LO_NR Or Bemerkungsrow("BDG_KURZ_BEZEICHNUNG") = str_GS_LO_NR Or Bemerkungsrow("BDG_LANG_BEZEICHNUNG") = str_GS_LO_NR Then

                                strSG_LO_NR = CStr(Bemerkungsrow("BDG_BILDUNGSGANG_ID"))
                            End If

                        Next

                    Catch
                        strSG_LO_NR = "0"
                    End Try

                    Try

                        If strbolSchulart <> "" Then

                            strHk = "1"

                        Else
                            strHk = "0"

                        End If

                    Catch

                    End Try

                    Try
                        strsql_Schulstelle = "Select * from Schulstelle where SST_SCHULSTELLEN_ID <> 0"

                        Dim table_SVN_Schulstelle As DataTable
                        table_SVN_Schulstelle = m_DS_Referenzlisten.Tables("SVN_Schulstelle")

                        intSchulNr = CInt(table_SVN_Schulstelle.Rows(0)("SST_SCHULSTELLEN_ID"))

                    Catch
                        intSchulNr = 0

                    End Try
                    ' The success message is logged only after all fields of the row have been
                    ' written. A row skipped by the outer Catch produces a message box instead of
                    ' this entry.
                    lbxInfo.Items.Add("Klasse " + strKlId_NR + " wurde hinzugefügt !")
                    lbxInfo.SetSelected(lbxInfo.Items.Count - 1, True)

                Catch ex As Exception
                    MsgBox(ex.Message)

                End Try

                i = i + 1

            Next

            ' Closing after the loop flushes and releases Klasse.txt. The cancel path closes the
            ' writer itself before returning.
            writer_new_Klasse.Close()
        Else

            ' m_ErrMessage limits the missing-import message to a single display. Once set to
            ' True, later clicks skip it, because this handler never resets the flag.
            If m_ErrMessage = False Then
                MessageBox.Show("Sie haben ihre S-Plan-Dateien(Klasse) noch nicht importiert")
                m_ErrMessage = True

            End If
        End If

        ' Runs on both paths and keeps the newest lbxInfo entry selected, so the list shows the
        ' latest message.
        If lbxInfo.Items.Count > 0 Then lbxInfo.SetSelected(lbxInfo.Items.Count - 1, True)

    End Sub

End Class
