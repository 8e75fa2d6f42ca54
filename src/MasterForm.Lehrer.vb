Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports System.IO
Imports System.Windows.Forms

Partial Public Class MasterForm
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Writes one tilde-separated line per teacher row of the LEHRER data file to Lehrer.txt under
    ''' GetRoot(). Progress is shown in lbxInfo and the status-bar progress bar, and the run stops
    ''' when btnAbbrechen carries the cancel caption. A missing data file is only logged.
    ''' </summary>
    Private Sub btnIMPLehrer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnIMPLehrer.Click

        ' activateForm is called with False before the data file is checked, so it runs on every
        ' click, including the branch where LEHRER.SBF is missing and only the protocol entry
        ' follows.
        activateForm(False)

        ' nummer is declared outside the row loop and holds only the Titel value of each row. Both
        ' the normal path and the Catch of the Titel block assign it before writing, so the
        ' starting "0" never reaches the file. For example, a first row with a null Titel writes
        ' an empty third field, not "0".
        Dim nummer As String = "0"

        ' str_ortsteil and str_Ortsteil_anf live outside the row loop, so they keep their values
        ' from one row to the next. The Privatort block sets both for a null value. Its Catch also
        ' sets both, but an early failure inside the inner Try leaves the part not yet assigned as
        ' the previous row left it.
        Dim str_ortsteil As String = ""
        ' This starts as two single quotes, the quoted form of an empty value, matching the
        ' wrapping applied to the second part of Privatort below.
        Dim str_Ortsteil_anf As String = "''"
        ' StaatAngehNr_temp is filled only by the second AnsparVon and AnsparBis reads near the
        ' end of each line. Their Catch blocks write the empty field directly and leave the
        ' variable as it was, which does not change the file.
        Dim StaatAngehNr_temp As String = ""

        ' With Option Strict Off the integer literal 1 is converted implicitly, so this String
        ' holds "1".
        Dim AnsparPhase_Start As String = 1
        Dim StaatsAngeh_s As String = ""

        ' The data file is looked up in the "d" subfolder of the GetMerkerSplan() path. If it is
        ' absent, nothing is written.
        If System.IO.File.Exists(m_Steuerung.GetMerkerSplan() + "\d\LEHRER.SBF") Then
            ' Copy is needed because a DataTable can belong to only one DataSet. Adding the table
            ' returned by popIT directly would throw if another DataSet already holds it.
            m_dsLehrer.Tables.Add(popIT("_EHRER.SBF").Copy)

            ' Processing continues only when m_dsLehrer holds exactly one table. Any other count
            ' shows the message and returns before Lehrer.txt is created.
            If m_dsLehrer.Tables.Count <> 1 Then
                ' Tables.Add runs before this check, and m_dsLehrer is a form field rather than a
                ' local, so the count also includes any tables it already held. The export goes on
                ' only when the table added just above is the only one. With two or more tables
                ' the run ends here and Lehrer.txt is not touched.
                MessageBox.Show("Es sind keine Lehrerdaten zum exportieren vorhanden.")
                ' Return leaves right after the message box, so lbxInfo gets neither the start
                ' entry nor the completion entry in this case.
                Return
            End If

            ' The start entry is added only after the table check passes, so it appears only for
            ' runs that go on to create Lehrer.txt.
            lbxInfo.Items.Add("*****Der Export der Lehrer wurde gestartet*****")
            ' Selecting the last index scrolls lbxInfo to the entry just added. Items.Count - 1 is
            ' a valid index here because Add has just made the list non-empty. Every
            ' lbxInfo.Items.Add in this handler is followed by the same SetSelected call.
            lbxInfo.SetSelected(lbxInfo.Items.Count - 1, True)

            ' File.CreateText overwrites an existing Lehrer.txt and writes UTF-8. GetRoot() is
            ' joined without a separator, so it must end with one.
            Dim swLE As StreamWriter = File.CreateText(GetRoot() & "Lehrer.txt")
            ' dtrR is the loop variable of the For Each below. It is declared here, outside the
            ' loop, so after the loop it still refers to the last row processed.
            Dim dtrR As DataRow
            ' LEntryS receives the IMPBENID result at the end of each row and is written with
            ' WriteLine as the final value of the line, the only one without a trailing tilde.
            Dim LEntryS As String
            ' State is only a holder for the DNr, DeputatSoll and DeputatIst columns further down.
            ' Its value never decides which fields are written.
            Dim State As String
            ' This is written before the blPersonal check, so Lehrer.txt gets this part even when
            ' no teacher rows are exported.
            WriteDefLehrer(swLE)

            ' When blPersonal is not True, no rows are written, but the file is still closed and
            ' the completion message is still shown.
            If m_Steuerung.m_merkerAssi4.blPersonal = True Then
                Try
                    ' Maximum is one less than the row count because PerformStep runs once per
                    ' row, before that row is written, and the bar clamps at Maximum. With 30 rows
                    ' Maximum is 29, and the last step stays at 29. With no rows the value would
                    ' be -1, which ProgressBar.Maximum rejects with an exception, so the Catch
                    ' falls back to 10.
                    ToolStripProgressBar1.Maximum = m_dsLehrer.Tables(0).Rows.Count - 1

                Catch ex As Exception
                    ToolStripProgressBar1.Maximum = 10
                End Try
                ' Step is 1, so each PerformStep moves the bar by one row. With a single row
                ' Maximum is 0 and the bar stays at its start for the whole run. With three rows
                ' Maximum is 2, and the value goes to 1, then 2, and stays at 2 on the third step.
                ToolStripProgressBar1.Step = 1
                ' Value starts at 0 on each run, since the bar may still hold the position from a
                ' previous run.
                ToolStripProgressBar1.Value = 0
                ' Each row becomes exactly one line. When every block writes its usual fields, a
                ' line holds 120 tilde-terminated fields followed by the IMPBENID value. Counting
                ' from 1, LehrerKZ is field 1, NationKZ field 13, Familienstand field 28,
                ' AnsparVon fields 41 and 75, KeinLBVLehrerJN field 79 and RedPool5 field 120. In
                ' the file, position is the only thing that ties a field to its column.
                For Each dtrR In m_dsLehrer.Tables(0).Rows
                    ' PerformStep runs before the cancel check, so the row on which a cancel is
                    ' noticed still moves the bar one step, although none of that row is written.
                    ToolStripProgressBar1.PerformStep()
                    ' DoEvents lets a click on btnAbbrechen, and any other queued UI event, run
                    ' during the loop. Without it the caption check below could never see a
                    ' change.
                    Application.DoEvents()
                    ' Cancellation is signalled only through the caption of btnAbbrechen. The
                    ' comparison is exact, so whatever sets the caption must use "abbrechen...."
                    ' character for character.
                    If btnAbbrechen.Text = "abbrechen...." Then
                        ' A cancel is noticed only between rows. The caption is read once per row,
                        ' right after DoEvents, so a click that arrives while a row is being
                        ' written takes effect at the start of the next row.
                        lbxInfo.Items.Add("*****Lehrerimport abgebrochen*****")
                        lbxInfo.SetSelected(lbxInfo.Items.Count - 1, True)
                        ' The file is closed with the rows already written and the current row is
                        ' dropped. Exit Sub skips the completion message, so a cancelled run
                        ' leaves a shorter Lehrer.txt behind.
                        swLE.Close()
                        Exit Sub
                    End If
                    ' These locals are declared inside the loop without initializers. In Visual
                    ' Basic such a local keeps its value from the previous iteration, but every
                    ' block below assigns its variable before writing it, so no value carried over
                    ' from the last row reaches the file.
                    Dim KZ As String
                    Dim Name As String
                    Dim Vorname As String
                    Dim Strasse As String
                    Dim HausNummer As String
                    Dim lBuLand As String
                    Dim lRegion As String
                    Dim LNr As String
                    Dim Telefon As String
                    Dim Mobil As String
                    Dim Telefax As String
                    Dim MailPriv As String
                    Dim Geburtsort As String
                    Dim PASS As String
                    Dim Amtsbez As String
                    Dim Perli As String
                    Dim Fun_Stelle As String
                    Dim GFun_Stelle As String
                    Dim Abteilung As String
                    Dim Konfession As String
                    Dim Familienstand As String
                    Dim Kinder As String
                    Dim Ansparphase As String
                    Dim AnsparDatumV As String
                    Dim AnsparDatumB As String
                    Dim Geburtstag As String
                    Dim Namenszusatz As String
                    Dim Auswirkung_ab As String
                    Dim Auswirkung_kat As String
                    Dim Auswirkung_grad As String
                    Dim EMAIL As String
                    Dim LehrZi_KZ As String
                    Dim LehrPath As String
                    Dim LehrStat As String
                    Dim DienstArtKZ As String
                    Dim StatKZiff As String
                    Dim MutterA As String
                    Dim MutterB As String
                    Dim Ausfall_v As String
                    Dim Ausfall_b As String
                    Dim Beschaeftigt_Seit As String
                    Dim ArbeitszeitProzentTF As String
                    Dim BehinderungProzentTF As String
                    Dim Ansparphase_bis As String
                    Dim Ansparphase_von As String
                    Dim Ansparphase_aktuell As String
                    Dim StaatsAngeh As String
                    Dim Zahlungsmodalitaet As String
                    Dim AendZahlMudTermin As String

                    Dim sattstnr As String
                    Dim APersNr As String
                    Dim lGeschlecht As String
                    Dim lPLZ As String
                    Dim lStaatsAngehID As String
                    Dim NatKZRD As String

                    Dim kein_lbv_lehrerJN As String
                    Dim statistiktext As String
                    Dim Ermes_stunden1 As String

                    Dim Ermes_stunden2 As String
                    Dim Ermes_stunden3 As String
                    Dim Ermes_stunden4 As String
                    Dim Ermes_stunden5 As String
                    Dim Reduk_grund1 As String
                    Dim Reduk_grund2 As String
                    Dim Reduk_grund3 As String
                    Dim Reduk_grund4 As String

                    Dim Reduk_grund5 As String
                    Dim Ermes_stunden_ziff1 As String
                    Dim Ermes_stunden_ziff2 As String
                    Dim Ermes_stunden_ziff3 As String
                    Dim Ermes_stunden_ziff4 As String
                    Dim Ermes_stunden_ziff5 As String
                    Dim stellen_anteil_reduziert1JN As String
                    Dim stellen_anteil_reduziert2JN As String

                    Dim stellen_anteil_reduziert3JN As String
                    Dim stellen_anteil_reduziert4JN As String
                    Dim stellen_anteil_reduziert5JN As String
                    Dim Reduk_von1 As String
                    Dim Reduk_von2 As String
                    Dim Reduk_von3 As String
                    Dim Reduk_von4 As String
                    Dim Reduk_von5 As String

                    Dim Reduk_bis1 As String
                    Dim Reduk_bis2 As String
                    Dim Reduk_bis3 As String
                    Dim Reduk_bis4 As String
                    Dim Reduk_bis5 As String
                    Dim zusatzbemerk_ermes1 As String

                    Dim zusatzbemerk_ermes2 As String
                    Dim zusatzbemerk_ermes3 As String
                    Dim zusatzbemerk_ermes4 As String
                    Dim zusatzbemerk_ermes5 As String

                    Dim PoolRD1 As String
                    Dim PoolRD2 As String
                    Dim PoolRD3 As String
                    Dim PoolRD4 As String
                    Dim PoolRD5 As String


                    ' Every field from here on follows one pattern: it has its own Try, and both
                    ' the normal path and the Catch write exactly one tilde-terminated field. This
                    ' keeps each column at a fixed position in the line even when a column is
                    ' missing from the table (indexing a DataRow by an unknown name throws) or a
                    ' conversion fails. Adding, removing or reordering any block shifts every
                    ' later column for the importer.
                    Try
                        ' KZ is used in two places: field 1 here, and the IMPBENID call that ends
                        ' the line. A null or unreadable LehrerKZ therefore gives an empty first
                        ' field and also a call of IMPBENID with "". CStr turns the column value
                        ' into text before RemoveLineBreaks sees it.
                        If IsDBNull(dtrR("LehrerKZ")) Then
                            KZ = ""
                            swLE.Write("~")
                        Else
                            KZ = RemoveLineBreaks(CStr(dtrR("LehrerKZ")))
                            swLE.Write(KZ + "~")
                        End If
                    Catch ex As Exception
                        KZ = ""
                        swLE.Write("~")
                    End Try

                    Try
                        If IsDBNull(dtrR("Geschlecht")) Then
                            lGeschlecht = "0"
                        Else
                            lGeschlecht = RemoveLineBreaks(dtrR("Geschlecht"))
                            ' Geschlecht is turned into a 0/1 flag. "1" becomes "0", and every
                            ' other value, including an empty one, becomes "1". A null or
                            ' unreadable value gives "0".
                            If lGeschlecht = "1" Then lGeschlecht = "0" Else lGeschlecht = "1"
                        End If
                        swLE.Write(lGeschlecht + "~")
                    Catch ex As Exception
                        lGeschlecht = "0"
                        swLE.Write("0~")
                    End Try

                    Try
                        ' Titel is written as read, without passing through RemoveLineBreaks().
                        If IsDBNull(dtrR("Titel")) Then nummer = "" Else nummer = CStr(dtrR("Titel"))
                        swLE.Write(nummer + "~")
                    Catch ex As Exception
                        nummer = ""
                        swLE.Write(nummer + "~")
                    End Try
                    Try
                        ' Name feeds both field 4 and the lbxInfo entry. For a null LehrerName the
                        ' field is empty and the entry reads "Lehrer  wurde hinzugefügt !", with
                        ' two spaces where the name would be.
                        If IsDBNull(dtrR("LehrerName")) Then Name = "" Else Name = RemoveLineBreaks(dtrR("LehrerName"))
                        swLE.Write(Name + "~")
                        ' The progress line is added only after the name field has been written,
                        ' so a failed read adds no line.
                        lbxInfo.Items.Add("Lehrer " & Name & " wurde hinzugefügt !")
                        ' One entry is added for each row whose name block succeeds, so lbxInfo
                        ' grows with the row count. 400 teachers add 400 entries between the start
                        ' line and the completion line.
                        lbxInfo.SetSelected(lbxInfo.Items.Count - 1, True)
                    Catch ex As Exception
                        Name = ""
                        swLE.Write(Name + "~")
                    End Try
                    Try
                        If IsDBNull(dtrR("LehrerVorname")) Then Vorname = "" Else Vorname = RemoveLineBreaks(dtrR("LehrerVorname"))
                        swLE.Write(Vorname + "~")
                    Catch ex As Exception
                        Vorname = ""
                        swLE.Write("~")
                    End Try
                    Try
                        If IsDBNull(dtrR("Privatstrasse")) Then
                            Strasse = ""
                            HausNummer = ""
                        Else
                            ' Fields 6 and 7 both come from the single Privatstrasse column.
                            ' Strasse comes from its text, and HausNummer from what HausNr returns
                            ' for that same text. They are written in that order.
                            Strasse = CStr(dtrR("Privatstrasse"))
                            ' HausNr gets the street as read. RemoveLineBreaks() is applied to both parts only
                            ' afterwards.
                            HausNummer = HausNr(Strasse)
                            Strasse = RemoveLineBreaks(Strasse)
                            HausNummer = RemoveLineBreaks(HausNummer)
                        End If
                        swLE.Write(Strasse + "~")
                        swLE.Write(HausNummer + "~")
                    Catch ex As Exception
                        Strasse = ""
                        ' Two empty fields keep both the street and the house-number columns.
                        swLE.Write("~~")
                    End Try
                    Try
                        ' Bundesland and LandRegion each have their own Try. A missing LandRegion
                        ' column still leaves Bundesland in field 8 and writes an empty field 9.
                        If IsDBNull(dtrR("Bundesland")) Then lBuLand = "" Else lBuLand = RemoveLineBreaks(dtrR("Bundesland"))
                        swLE.Write(lBuLand + "~")
                    Catch ex As Exception
                        lBuLand = ""
                        swLE.Write("~")
                    End Try
                    Try
                        If IsDBNull(dtrR("LandRegion")) Then lRegion = "" Else lRegion = RemoveLineBreaks(dtrR("LandRegion"))
                        swLE.Write(lRegion + "~")
                    Catch ex As Exception
                        lRegion = ""
                        swLE.Write("~")
                    End Try
                    Try
                        If IsDBNull(dtrR("Privatort")) Then
                            str_ortsteil = ""
                            ' A null Privatort writes an empty field 10 and '' in field 11. A
                            ' failure anywhere in this block writes two empty fields instead. So
                            ' field 11 holds '' for a null value but is truly empty after a read
                            ' error.
                            str_Ortsteil_anf = "''"
                        Else
                            ' The second part returned by getOrtsteil is always wrapped in single
                            ' quotes, so an empty one is written as ''. Failures inside the inner
                            ' Try are swallowed, and anything assigned before the failure remains.
                            Dim ret() As String = Tools.getOrtsteil(dtrR("Privatort"))
                            ' getOrtsteil is called outside this inner Try. An exception from it
                            ' reaches the outer Catch, which writes two empty fields. Only
                            ' failures while reading ret are swallowed here.
                            Try

                                ' If ret has only one element, str_ortsteil is assigned and the
                                ' read of ret(1) then fails. Because str_Ortsteil_anf is declared
                                ' outside the loop, field 11 then holds whatever the previous row
                                ' left in it.
                                str_ortsteil = ret(0)
                                If ret(1) = "" Then
                                    str_Ortsteil_anf = "'" & ret(1) & "'"
                                Else
                                    str_Ortsteil_anf = "'" & ret(1) & "'"
                                End If
                                str_ortsteil = ret(0)
                            Catch ex3 As Exception

                            End Try

                        End If

                        swLE.Write(str_ortsteil + "~")
                        swLE.Write(str_Ortsteil_anf + "~")
                    Catch ex As Exception
                        ' Two empty fields, one for each Privatort column written above.
                        swLE.Write("~~")
                        str_ortsteil = ""
                        str_Ortsteil_anf = ""
                    End Try
                    Try
                        If IsDBNull(dtrR("PrivatPLZ")) Then lPLZ = "" Else lPLZ = RemoveLineBreaks(dtrR("PrivatPLZ"))
                        swLE.Write(lPLZ + "~")
                    Catch ex As Exception
                        swLE.Write("~")
                        lPLZ = ""
                    End Try


                    ' NationKZ becomes a nationality ID. Null, "000", "d" or "dt" (compared after
                    ' ToLower) give "118" without a lookup. Other codes go to GetStaatsAngehID2
                    ' and fall back to "118" if it throws. A failure outside the lookup writes "1"
                    ' instead, so the two fallbacks differ.
                    Try
                        If IsDBNull(dtrR("NationKZ")) Then
                            lStaatsAngehID = "118"
                        Else
                            NatKZRD = RemoveLineBreaks(dtrR("NationKZ"))

                            ' Only "000" is compared as written. "d" and "dt" are compared after
                            ' ToLower, so "D", "DT" and "Dt" all give "118". A code such as "DE"
                            ' matches none of the three and goes to the lookup. Because Or
                            ' evaluates every operand, ToLower runs twice for each value that
                            ' reaches this line.
                            If NatKZRD = "000" Or NatKZRD.ToLower = "d" Or NatKZRD.ToLower = "dt" Then
                                lStaatsAngehID = "118"
                            Else

                                Dim strKom3 As String = "SELECT SG_SCHLUESSEL, SG_STAATSANGEH_ID FROM  SD_STAATSANGEH WHERE (SG_SCHLUESSEL = '" & NatKZRD & "')"
                                Try
                                    ' GetStaatsAngehID2 is called once for every row whose code is
                                    ' none of the three shortcut values. This loop keeps no lookup
                                    ' results between rows.
                                    lStaatsAngehID = GetStaatsAngehID2(NatKZRD)
                                Catch e1 As Exception
                                    lStaatsAngehID = "118"
                                End Try
                            End If
                        End If
                        swLE.Write(lStaatsAngehID + "~")
                    Catch ex As Exception
                        lStaatsAngehID = "1"
                        swLE.Write("1~")
                    End Try
                    Try
                        If IsDBNull(dtrR("LehrerID")) Then
                            APersNr = ""
                        Else
                            ' LehrerID is wrapped in single quotes. A null ID gives an empty field
                            ' without quotes.
                            APersNr = "'" + RemoveLineBreaks(dtrR("LehrerID")) + "'"
                        End If
                        swLE.Write(APersNr + "~")
                    Catch ex As Exception
                        APersNr = ""
                        swLE.Write("~")
                    End Try
                    Try
                        ' PrivatTelefon, PrivatHandy, Schultelefon and PrivatFax fill fields 15 to
                        ' 18. Schultelefon is held in the variable LNr, which has nothing to do
                        ' with the column named LNr that is written later as field 70.
                        If IsDBNull(dtrR("PrivatTelefon")) Then
                            Telefon = ""
                        Else
                            Telefon = RemoveLineBreaks(dtrR("PrivatTelefon"))
                        End If
                        swLE.Write(Telefon + "~")
                    Catch ex As Exception
                        Telefon = ""
                        swLE.Write("~")
                    End Try
                    Try
                        If IsDBNull(dtrR("PrivatHandy")) Then
                            Mobil = ""
                        Else
                            Mobil = RemoveLineBreaks(dtrR("PrivatHandy"))
                        End If
                        swLE.Write(Mobil + "~")
                    Catch ex As Exception
                        Mobil = ""
                        swLE.Write("~")
                    End Try
                    Try
                        If IsDBNull(dtrR("Schultelefon")) Then
                            LNr = ""
                        Else
                            LNr = RemoveLineBreaks(dtrR("Schultelefon"))
                        End If
                        swLE.Write(LNr + "~")
                    Catch ex As Exception
                        LNr = ""
                        swLE.Write("~")
                    End Try
                    Try
                        If IsDBNull(dtrR("PrivatFax")) Then
                            Telefax = ""
                        Else
                            Telefax = RemoveLineBreaks(dtrR("PrivatFax"))
                        End If
                        swLE.Write(Telefax + "~")
                    Catch ex As Exception
                        Telefax = ""
                        swLE.Write("~")
                    End Try

                    Try
                        ' privateEMail is field 19 and SchulEMail is field 33. They are separate
                        ' columns in separate places of the line.
                        If IsDBNull(dtrR("privateEMail")) Then
                            MailPriv = ""
                        Else
                            MailPriv = RemoveLineBreaks(dtrR("privateEMail"))
                        End If
                        swLE.Write(MailPriv + "~")
                    Catch ex As Exception
                        MailPriv = ""
                        swLE.Write("~")
                    End Try

                    Try
                        If IsDBNull(dtrR("Geburtsort")) Then
                            Geburtsort = ""
                        Else
                            Geburtsort = RemoveLineBreaks(dtrR("Geburtsort"))
                        End If
                        swLE.Write(Geburtsort + "~")
                    Catch ex As Exception
                        Geburtsort = ""
                        swLE.Write("~")
                    End Try

                    Try
                        If IsDBNull(dtrR("Passwort")) Then
                            PASS = ""
                        Else
                            PASS = RemoveLineBreaks(dtrR("Passwort"))
                        End If
                        swLE.Write(PASS + "~")
                    Catch ex As Exception
                        ' A null Passwort gives an empty field, but a read failure writes "N".
                        PASS = "N"
                        swLE.Write("N~")
                    End Try
                    Try
                        If IsDBNull(dtrR("LehrerAmtsbez")) Then
                            Amtsbez = ""
                        Else
                            Amtsbez = RemoveLineBreaks(dtrR("LehrerAmtsbez"))
                        End If
                        swLE.Write(Amtsbez + "~")
                    Catch ex As Exception
                        Amtsbez = ""
                        swLE.Write("~")
                    End Try

                    Try
                        If IsDBNull(dtrR("PersonalNummer")) Then
                            ' PersonalNummer falls back to "0", not to an empty field, for both
                            ' null and failure.
                            Perli = "0"
                        Else
                            Perli = RemoveLineBreaks(dtrR("PersonalNummer"))
                        End If
                        swLE.Write(Perli + "~")
                    Catch ex As Exception
                        Perli = "0"
                        swLE.Write("0~")
                    End Try

                    Try
                        If IsDBNull(dtrR("Funktionsstelle")) Then
                            Fun_Stelle = ""
                        Else
                            Fun_Stelle = RemoveLineBreaks(dtrR("Funktionsstelle"))
                        End If
                        swLE.Write(Fun_Stelle + "~")
                    Catch ex As Exception
                        Fun_Stelle = ""
                        swLE.Write("~")
                    End Try

                    Try
                        If IsDBNull(dtrR("GFunktionsstell")) Then
                            GFun_Stelle = ""
                        Else
                            GFun_Stelle = RemoveLineBreaks(dtrR("GFunktionsstell"))
                        End If
                        swLE.Write(GFun_Stelle + "~")
                    Catch ex As Exception
                        GFun_Stelle = ""
                        swLE.Write("~")
                    End Try
                    Try
                        If IsDBNull(dtrR("AbtNr")) Then
                            Abteilung = ""
                        Else
                            Abteilung = RemoveLineBreaks(dtrR("AbtNr"))
                        End If
                        swLE.Write(Abteilung + "~")
                    Catch ex As Exception
                        Abteilung = ""
                        swLE.Write("~")
                    End Try
                    Try
                        If IsDBNull(dtrR("Konfession")) Then
                            Konfession = ""
                        Else
                            Konfession = RemoveLineBreaks(dtrR("Konfession"))
                        End If
                        swLE.Write(Konfession + "~")
                    Catch ex As Exception
                        Konfession = ""
                        swLE.Write("~")
                    End Try
                    Try
                        If IsDBNull(dtrR("Familienstand")) Then
                            Familienstand = ""
                        Else
                            ' Familienstand is converted by getFamilienStand instead of RemoveLineBreaks().
                            Familienstand = getFamilienStand(CStr(dtrR("Familienstand")))

                        End If
                        swLE.Write(Familienstand + "~")
                    Catch ex As Exception
                        ' This Catch also covers exceptions thrown by getFamilienStand. Any value
                        ' that makes getFamilienStand throw yields an empty field 28 and does not
                        ' stop the export.
                        Familienstand = ""
                        swLE.Write("~")
                    End Try
                    Try
                        If IsDBNull(dtrR("EStatLehAnzKind")) Then
                            Kinder = ""
                        Else
                            ' EStatLehAnzKind is read twice, here for field 29 and later through
                            ' ToString for field 44. The two reads differ only for a null value:
                            ' this one writes an empty field without calling RemoveLineBreaks,
                            ' while the later one passes the empty ToString result to it.
                            Kinder = RemoveLineBreaks(dtrR("EStatLehAnzKind"))
                        End If
                        swLE.Write(Kinder + "~")
                    Catch ex As Exception
                        Kinder = ""
                        swLE.Write("~")
                    End Try
                    Try
                        ' Fields read with ToString need no IsDBNull check, because
                        ' DBNull.ToString returns an empty string. Date columns are formatted by
                        ' DateTime.ToString with the current culture and include the time, e.g.
                        ' "01.02.1980 00:00:00" under a German culture.
                        Auswirkung_ab = dtrR("DatBehindAusw").ToString
                        swLE.Write(Auswirkung_ab & "~")
                    Catch ex As Exception
                        ' The value set in this Catch stays in the variable only, and the file
                        ' gets an empty field. The same holds for the date defaults in the Catch
                        ' blocks below.
                        Auswirkung_ab = "00.00.0000"
                        swLE.Write("~")
                    End Try
                    Try
                        ' BehindKategorie is read with ToString, so a null reaches
                        ' RemoveLineBreaks as an empty string and is never seen by an IsDBNull
                        ' test. This block and most of those below work the same way.
                        Auswirkung_kat = RemoveLineBreaks(dtrR("BehindKategorie").ToString)
                        swLE.Write(Auswirkung_kat + "~")
                    Catch ex As Exception
                        Auswirkung_kat = ""
                        swLE.Write("~")
                    End Try

                    Try
                        If IsDBNull(dtrR("BehinderGrad")) Then
                            Auswirkung_grad = ""
                        Else
                            Auswirkung_grad = RemoveLineBreaks(dtrR("BehinderGrad"))
                        End If
                        swLE.Write(Auswirkung_grad + "~")
                    Catch ex As Exception
                        Auswirkung_grad = ""
                        swLE.Write("~")
                    End Try

                    Try
                        If IsDBNull(dtrR("SchulEMail")) Then
                            EMAIL = ""
                        Else
                            EMAIL = RemoveLineBreaks(dtrR("SchulEMail"))
                        End If
                        swLE.Write(EMAIL + "~")
                    Catch ex As Exception
                        EMAIL = ""
                        swLE.Write("~")
                    End Try

                    Try
                        If IsDBNull(dtrR("Lehrerzimmer")) Then
                            LehrZi_KZ = ""
                        Else
                            LehrZi_KZ = RemoveLineBreaks(dtrR("Lehrerzimmer"))
                        End If
                        swLE.Write(LehrZi_KZ + "~")
                    Catch ex As Exception
                        LehrZi_KZ = ""
                        swLE.Write("~")
                    End Try
                    Try
                        If IsDBNull(dtrR("LehrerPfad")) Then
                            LehrPath = ""
                        Else
                            LehrPath = RemoveLineBreaks(dtrR("LehrerPfad"))
                        End If
                        swLE.Write(LehrPath + "~")
                    Catch ex As Exception
                        LehrPath = ""
                        swLE.Write("~")
                    End Try

                    Try
                        If IsDBNull(dtrR("LehrerStatus")) Then
                            LehrStat = ""
                        Else
                            LehrStat = RemoveLineBreaks(dtrR("LehrerStatus"))
                        End If
                        swLE.Write(LehrStat + "~")
                    Catch ex As Exception
                        LehrStat = ""
                        swLE.Write("~")
                    End Try

                    Try
                        If IsDBNull(dtrR("DienstArt")) Then
                            DienstArtKZ = ""
                        Else
                            DienstArtKZ = RemoveLineBreaks(dtrR("DienstArt"))
                        End If
                        swLE.Write(DienstArtKZ + "~")
                    Catch ex As Exception
                        DienstArtKZ = ""
                        swLE.Write("~")
                    End Try
                    Try
                        ' StatKennziffer is checked for null and then also converted with ToString
                        ' before RemoveLineBreaks, so a numeric value arrives as text. The same
                        ' column fills field 66 later, through ToString alone.
                        If IsDBNull(dtrR("StatKennziffer")) Then
                            StatKZiff = ""
                        Else
                            StatKZiff = RemoveLineBreaks(dtrR("StatKennziffer").ToString)
                        End If
                        swLE.Write(StatKZiff + "~")
                    Catch ex As Exception
                        StatKZiff = ""
                        swLE.Write("~")
                    End Try

                    Try
                        Geburtstag = dtrR("Geburtstag").ToString
                        swLE.Write(Geburtstag + "~")
                    Catch ex As Exception
                        Geburtstag = "01.01.1900"
                        swLE.Write("~")
                    End Try
                    Try

                        Namenszusatz = RemoveLineBreaks(dtrR("Namenszusatz").ToString)
                        swLE.Write(Namenszusatz + "~")
                    Catch ex As Exception
                        Namenszusatz = ""
                        swLE.Write("~")
                    End Try

                    Try
                        ' AnsparVon and AnsparBis first appear here as fields 41 and 42. The same
                        ' two columns are written again as fields 75 and 76, both times through
                        ' ToString, so within one row the two pairs carry identical text.
                        Ansparphase_von = dtrR("AnsparVon").ToString
                        swLE.Write(Ansparphase_von + "~")
                    Catch ex As Exception
                        Ansparphase_von = "01.01.1900"
                        swLE.Write("~")
                    End Try

                    Try
                        Ansparphase_bis = dtrR("AnsparBis").ToString
                        swLE.Write(Ansparphase_bis + "~")

                    Catch ex As Exception
                        Ansparphase_bis = "01.01.1900"
                        swLE.Write("~")
                    End Try

                    Try
                        Ansparphase = RemoveLineBreaks(dtrR("Ansparphase").ToString)
                        swLE.Write(Ansparphase + "~")
                    Catch ex As Exception
                        Ansparphase = ""
                        swLE.Write("~")
                    End Try

                    Try
                        ' EStatLehAnzKind is written a second time here. The earlier Kinder field
                        ' and this one each occupy their own column, so neither can be dropped
                        ' without moving every later column.
                        Kinder = RemoveLineBreaks(dtrR("EStatLehAnzKind").ToString) 'ESTATLEHANZKIND
                        swLE.Write(Kinder + "~")
                    Catch ex As Exception
                        Kinder = ""
                        swLE.Write("~")
                    End Try

                    Try
                        ' VorausGebTermin and TatsGebTermin fill fields 45 and 46. When
                        ' AnsparDatumV is later overwritten by the second DatBehindAusw read,
                        ' field 45 is already on disk and does not change.
                        AnsparDatumV = dtrR("VorausGebTermin").ToString
                        swLE.Write(AnsparDatumV + "~")
                    Catch ex As Exception
                        AnsparDatumV = "01.01.1900"
                        swLE.Write("~")
                    End Try
                    Try
                        AnsparDatumB = dtrR("TatsGebTermin").ToString
                        swLE.Write(AnsparDatumB + "~")
                    Catch ex As Exception
                        AnsparDatumB = "01.01.1900"
                        swLE.Write("~")
                    End Try

                    Try
                        ' MutterschutzVon and MutterschutzBis, then AusfallVon and AusfallBis,
                        ' then BeschaeftSeit fill fields 47 to 51 in that order. Each Von field
                        ' comes directly before its matching Bis field.
                        MutterA = dtrR("MutterschutzVon").ToString
                        swLE.Write(MutterA + "~")
                    Catch ex As Exception
                        MutterA = "01.01.1900"
                        swLE.Write("~")
                    End Try

                    Try
                        MutterB = dtrR("MutterschutzBis").ToString
                        swLE.Write(MutterB + "~")
                    Catch ex As Exception
                        MutterB = "01.01.1900"
                        swLE.Write("~")
                    End Try


                    Try
                        Ausfall_v = dtrR("AusfallVon").ToString
                        swLE.Write(Ausfall_v + "~")
                    Catch ex As Exception
                        Ausfall_v = "01.01.1900"
                        swLE.Write("~")
                    End Try

                    Try
                        Ausfall_b = dtrR("AusfallBis").ToString
                        swLE.Write(Ausfall_b + "~")
                    Catch ex As Exception
                        Ausfall_b = "01.01.1900"
                        swLE.Write("~")
                    End Try

                    Try
                        Beschaeftigt_Seit = dtrR("BeschaeftSeit").ToString
                        swLE.Write(Beschaeftigt_Seit + "~")
                    Catch ex As Exception
                        Beschaeftigt_Seit = "01.01.1900"
                        swLE.Write("~")
                    End Try

                    Try
                        ' LBVArbeitsGebt, BehinderGrad and StellvertrStd are passed to RemoveLineBreaks() as the
                        ' raw column value, without ToString and without an IsDBNull check.
                        ArbeitszeitProzentTF = RemoveLineBreaks(dtrR("LBVArbeitsGebt"))
                        swLE.Write(ArbeitszeitProzentTF + "~")
                    Catch ex As Exception
                        ' The "0" set here stays in the variable only, like the "0" in the
                        ' StellvertrStd, BehinderGrad and Geburtsname Catch blocks. Field 52 is
                        ' written empty.
                        ArbeitszeitProzentTF = "0"
                        swLE.Write("~")
                    End Try
                    Try
                        ' BehinderGrad is written a second time here, this time without an
                        ' IsDBNull check.
                        BehinderungProzentTF = RemoveLineBreaks(dtrR("BehinderGrad"))
                        swLE.Write(BehinderungProzentTF + "~")
                    Catch ex As Exception
                        BehinderungProzentTF = "0"
                        swLE.Write("~")
                    End Try
                    Try
                        ' DatBehindAusw also appears a second time. AnsparDatumV only holds the
                        ' value here.
                        AnsparDatumV = dtrR("DatBehindAusw").ToString
                        swLE.Write(AnsparDatumV + "~")
                    Catch ex As Exception
                        AnsparDatumV = "01.01.1900"
                        swLE.Write("~")
                    End Try
                    Try
                        ' From here on, variable names are reused for unrelated columns:
                        ' Schuleintritt goes into Ansparphase_von, Geburtsname into StaatsAngeh,
                        ' and several columns into NatKZRD and State. The column name inside
                        ' dtrR(...) decides what the field holds.
                        Ansparphase_von = dtrR("Schuleintritt").ToString
                        swLE.Write(Ansparphase_von + "~")
                    Catch ex As Exception
                        Ansparphase_von = "01.01.1900"
                        swLE.Write("~")
                    End Try
                    Try
                        Ansparphase_bis = dtrR("Schulaustritt").ToString
                        swLE.Write(Ansparphase_bis + "~")
                    Catch ex As Exception
                        Ansparphase_bis = "01.01.1900"
                        swLE.Write("~")
                    End Try
                    Try
                        Ansparphase_aktuell = RemoveLineBreaks(dtrR("StellvertrStd"))
                        swLE.Write(Ansparphase_aktuell + "~")
                    Catch ex As Exception
                        Ansparphase_aktuell = "0"
                        swLE.Write("~")
                    End Try
                    Try
                        ' Geburtsname, field 58, is passed to RemoveLineBreaks as the raw column
                        ' value, without ToString or IsDBNull, the same way as LBVArbeitsGebt. How
                        ' a null is handled therefore depends on RemoveLineBreaks. If it throws,
                        ' the field is empty.
                        StaatsAngeh = RemoveLineBreaks(dtrR("Geburtsname"))
                        swLE.Write(StaatsAngeh + "~")
                    Catch ex As Exception
                        StaatsAngeh = "0"
                        swLE.Write("~")
                    End Try
                    Try
                        ' MauAbzuRech and the four Mau columns after it fill fields 59 to 63. The
                        ' first goes into Zahlungsmodalitaet. The other four all pass through
                        ' AendZahlMudTermin, so at the end of each row that variable holds the
                        ' MauPlusLJ value.
                        Zahlungsmodalitaet = RemoveLineBreaks(dtrR("MauAbzuRech").ToString)
                        swLE.Write(Zahlungsmodalitaet + "~")
                    Catch ex As Exception
                        Zahlungsmodalitaet = ""
                        swLE.Write("~")
                    End Try
                    Try
                        AendZahlMudTermin = RemoveLineBreaks(dtrR("MauMinusLJ").ToString)
                        swLE.Write(AendZahlMudTermin + "~")
                    Catch ex As Exception
                        AendZahlMudTermin = ""
                        swLE.Write("~")
                    End Try
                    Try
                        AendZahlMudTermin = RemoveLineBreaks(dtrR("MauMinusVJ").ToString)
                        swLE.Write(AendZahlMudTermin + "~")
                    Catch ex As Exception
                        AendZahlMudTermin = ""
                        swLE.Write("~")
                    End Try
                    Try
                        AendZahlMudTermin = RemoveLineBreaks(dtrR("MauPlusVJ").ToString)
                        swLE.Write(AendZahlMudTermin + "~")
                    Catch ex As Exception
                        AendZahlMudTermin = ""
                        swLE.Write("~")
                    End Try
                    Try
                        AendZahlMudTermin = RemoveLineBreaks(dtrR("MauPlusLJ").ToString)
                        swLE.Write(AendZahlMudTermin + "~")
                    Catch ex As Exception
                        AendZahlMudTermin = ""
                        swLE.Write("~")
                    End Try
                    Try
                        ' Perli was already written as PersonalNummer in field 23, so overwriting
                        ' it with UanFremdSchu for field 64 does not change anything written
                        ' earlier. This Catch resets it to "", while the PersonalNummer Catch used
                        ' "0".
                        Perli = RemoveLineBreaks(dtrR("UanFremdSchu").ToString)
                        swLE.Write(Perli + "~")
                    Catch ex As Exception
                        Perli = ""
                        swLE.Write("~")
                    End Try
                    Try
                        ' From SNr through FremdeSchule, fields 65 to 72 are each read through
                        ' ToString and RemoveLineBreaks. A null or absent column yields an empty
                        ' field and never moves its neighbours. The holding variables are
                        ' overwritten block after block, and the file does not depend on what they
                        ' carry between blocks.
                        sattstnr = RemoveLineBreaks(dtrR("SNr").ToString)
                        swLE.Write(sattstnr + "~")
                    Catch ex As Exception
                        sattstnr = ""
                        swLE.Write("~")
                    End Try
                    Try
                        ' StatKennziffer was already written further up; this is its second
                        ' column.
                        NatKZRD = RemoveLineBreaks(dtrR("StatKennziffer").ToString)
                        swLE.Write(NatKZRD + "~")
                    Catch ex As Exception
                        NatKZRD = ""
                        swLE.Write("~")
                    End Try
                    Try
                        NatKZRD = RemoveLineBreaks(dtrR("ZNr").ToString)
                        swLE.Write(NatKZRD + "~")
                    Catch ex As Exception
                        NatKZRD = ""
                        swLE.Write("~")
                    End Try
                    Try
                        State = RemoveLineBreaks(dtrR("DNr").ToString)
                        swLE.Write(State + "~")
                    Catch ex As Exception
                        State = ""
                        swLE.Write("~")
                    End Try
                    Try
                        NatKZRD = RemoveLineBreaks(dtrR("LANr").ToString)
                        swLE.Write(NatKZRD + "~")
                    Catch ex As Exception
                        NatKZRD = ""
                        swLE.Write("~")
                    End Try
                    Try
                        NatKZRD = RemoveLineBreaks(dtrR("LNr").ToString)
                        swLE.Write(NatKZRD + "~")
                    Catch ex As Exception
                        NatKZRD = ""
                        swLE.Write("~")
                    End Try
                    Try
                        NatKZRD = RemoveLineBreaks(dtrR("ANr").ToString)
                        swLE.Write(NatKZRD + "~")
                    Catch ex As Exception
                        NatKZRD = ""
                        swLE.Write("~")
                    End Try
                    Try
                        NatKZRD = RemoveLineBreaks(dtrR("FremdeSchule").ToString)
                        swLE.Write(NatKZRD + "~")
                    Catch ex As Exception
                        NatKZRD = ""
                        swLE.Write("~")
                    End Try
                    Try
                        ' If DeputatSoll and DeputatIst hold numbers, ToString uses the current
                        ' culture. For example, 24.5 is written as "24,5" under a German culture
                        ' and as "24.5" under an English one, so the same value can be written
                        ' differently on different machines.
                        State = RemoveLineBreaks(dtrR("DeputatSoll").ToString)
                        swLE.Write(State + "~")
                    Catch ex As Exception
                        State = ""
                        swLE.Write("~")
                    End Try
                    Try
                        State = RemoveLineBreaks(dtrR("DeputatIst").ToString)
                        swLE.Write(State + "~")
                    Catch ex As Exception
                        State = ""
                        swLE.Write("~")
                    End Try

                    ' AnsparVon and AnsparBis are written again here, after their first columns
                    ' further up.
                    Try
                        StaatAngehNr_temp = dtrR("AnsparVon").ToString
                        swLE.Write(StaatAngehNr_temp + "~")
                    Catch ex As Exception
                        swLE.Write("~")
                    End Try
                    Try
                        StaatAngehNr_temp = dtrR("AnsparBis").ToString
                        swLE.Write(StaatAngehNr_temp + "~")
                    Catch ex As Exception
                        swLE.Write("~")
                    End Try

                    Try
                        ' PlusMinusStd and ZuHaltendStd are fields 77 and 78. Their Catch blocks
                        ' write the empty field directly and leave NatKZRD unchanged. That does
                        ' not affect the file, because NatKZRD is reassigned before it is written
                        ' again.
                        NatKZRD = RemoveLineBreaks(dtrR("PlusMinusStd").ToString)
                        swLE.Write(NatKZRD + "~")
                    Catch ex As Exception
                        swLE.Write("~")
                    End Try

                    Try
                        NatKZRD = RemoveLineBreaks(dtrR("ZuHaltendStd").ToString)
                        swLE.Write(NatKZRD + "~")
                    Catch ex As Exception
                        swLE.Write("~")
                    End Try
                    Try
                        kein_lbv_lehrerJN = RemoveLineBreaks(dtrR("KeinLBVLehrerJN").ToString)
                        ' Only "J" becomes "1". Any other value, an empty one or a read failure
                        ' gives "0". The DStellenRed1JN to 5JN blocks below use the same mapping.
                        If kein_lbv_lehrerJN = "J" Then kein_lbv_lehrerJN = "1" Else kein_lbv_lehrerJN = "0"
                        ' Examples for field 79: "J" writes "1~", "N" writes "0~", and an empty or
                        ' null value writes "0~". The comparison is exact, so "J" with a space
                        ' before or after it also writes "0~", unless RemoveLineBreaks removes the
                        ' space.
                        swLE.Write(kein_lbv_lehrerJN + "~")
                    Catch ex As Exception
                        swLE.Write("0~")
                    End Try

                    Try
                        ' StatistikText is field 80, the last single field before the numbered
                        ' groups of five that fill fields 81 to 120.
                        statistiktext = RemoveLineBreaks(dtrR("StatistikText").ToString)
                        swLE.Write(statistiktext + "~")
                    Catch ex As Exception
                        swLE.Write("~")
                    End Try

                    Try
                        ' ErmassStdZiff1 to 5 go into the Ermes_stunden variables, and ErmassStd1
                        ' to 5 go into Ermes_stunden_ziff further down. The variable names are
                        ' crossed; the file order follows the column names.
                        Ermes_stunden1 = RemoveLineBreaks(dtrR("ErmassStdZiff1").ToString)
                        swLE.Write(Ermes_stunden1 + "~")
                    Catch ex As Exception
                        swLE.Write("~")
                    End Try

                    Try
                        Ermes_stunden2 = RemoveLineBreaks(dtrR("ErmassStdZiff2").ToString)
                        swLE.Write(Ermes_stunden2 + "~")
                    Catch ex As Exception
                        swLE.Write("~")
                    End Try

                    Try
                        Ermes_stunden3 = RemoveLineBreaks(dtrR("ErmassStdZiff3").ToString)
                        swLE.Write(Ermes_stunden3 + "~")
                    Catch ex As Exception
                        swLE.Write("~")
                    End Try

                    Try
                        Ermes_stunden4 = RemoveLineBreaks(dtrR("ErmassStdZiff4").ToString)
                        swLE.Write(Ermes_stunden4 + "~")
                    Catch ex As Exception
                        swLE.Write("~")
                    End Try

                    Try
                        Ermes_stunden5 = RemoveLineBreaks(dtrR("ErmassStdZiff5").ToString)
                        swLE.Write(Ermes_stunden5 + "~")
                    Catch ex As Exception
                        swLE.Write("~")
                    End Try

                    Try
                        ' ReduktionGrund1 to 5 fill fields 86 to 90, between the ErmassStdZiff
                        ' group and the ErmassStd group. Each numbered group keeps its members in
                        ' ascending order from 1 to 5.
                        Reduk_grund1 = RemoveLineBreaks(dtrR("ReduktionGrund1").ToString)
                        swLE.Write(Reduk_grund1 + "~")
                    Catch ex As Exception
                        Reduk_grund1 = ""
                        swLE.Write("~")
                    End Try

                    Try
                        Reduk_grund2 = RemoveLineBreaks(dtrR("ReduktionGrund2").ToString)
                        swLE.Write(Reduk_grund2 + "~")
                    Catch ex As Exception
                        Reduk_grund2 = ""
                        swLE.Write("~")
                    End Try

                    Try
                        Reduk_grund3 = RemoveLineBreaks(dtrR("ReduktionGrund3").ToString)
                        swLE.Write(Reduk_grund3 + "~")
                    Catch ex As Exception
                        Reduk_grund3 = ""
                        swLE.Write("~")
                    End Try
                    Try
                        Reduk_grund4 = RemoveLineBreaks(dtrR("ReduktionGrund4").ToString)
                        swLE.Write(Reduk_grund4 + "~")
                    Catch ex As Exception
                        Reduk_grund4 = ""
                        swLE.Write("~")
                    End Try
                    Try
                        Reduk_grund5 = RemoveLineBreaks(dtrR("ReduktionGrund5").ToString)
                        swLE.Write(Reduk_grund5 + "~")
                    Catch ex As Exception
                        Reduk_grund5 = ""
                        swLE.Write("~")
                    End Try


                    Try
                        ' ErmassStd1 to 5 are fields 91 to 95, ten places after ErmassStdZiff1 to
                        ' 5 (fields 81 to 85), with the five ReduktionGrund fields between them.
                        ' For example, ErmassStdZiff3 is field 83 and ErmassStd3 is field 93.
                        Ermes_stunden_ziff1 = RemoveLineBreaks(dtrR("ErmassStd1").ToString)
                        swLE.Write(Ermes_stunden_ziff1 + "~")
                    Catch ex As Exception
                        Ermes_stunden_ziff1 = ""
                        swLE.Write("~")
                    End Try
                    Try
                        Ermes_stunden_ziff2 = RemoveLineBreaks(dtrR("ErmassStd2").ToString)
                        swLE.Write(Ermes_stunden_ziff2 + "~")
                    Catch ex As Exception
                        Ermes_stunden_ziff2 = ""
                        swLE.Write("~")
                    End Try

                    Try
                        Ermes_stunden_ziff3 = RemoveLineBreaks(dtrR("ErmassStd3").ToString)
                        swLE.Write(Ermes_stunden_ziff3 + "~")
                    Catch ex As Exception
                        Ermes_stunden_ziff3 = ""
                        swLE.Write("~")
                    End Try
                    Try
                        Ermes_stunden_ziff4 = RemoveLineBreaks(dtrR("ErmassStd4").ToString)
                        swLE.Write(Ermes_stunden_ziff4 + "~")
                    Catch ex As Exception
                        Ermes_stunden_ziff4 = ""
                        swLE.Write("~")
                    End Try
                    Try
                        Ermes_stunden_ziff5 = RemoveLineBreaks(dtrR("ErmassStd5").ToString)
                        swLE.Write(Ermes_stunden_ziff5 + "~")
                    Catch ex As Exception
                        Ermes_stunden_ziff5 = ""
                        swLE.Write("~")
                    End Try
                    Try
                        ' DStellenRed1JN to 5JN are fields 96 to 100. Their Catch blocks write
                        ' "0~", the same value as anything other than "J", so a missing column
                        ' reads the same in the file as an explicit "N".
                        stellen_anteil_reduziert1JN = RemoveLineBreaks(dtrR("DStellenRed1JN").ToString)
                        If stellen_anteil_reduziert1JN = "J" Then stellen_anteil_reduziert1JN = "1" Else stellen_anteil_reduziert1JN = "0"
                        swLE.Write(stellen_anteil_reduziert1JN + "~")
                    Catch ex As Exception
                        stellen_anteil_reduziert1JN = "0"
                        swLE.Write("0~")
                    End Try
                    Try
                        stellen_anteil_reduziert2JN = RemoveLineBreaks(dtrR("DStellenRed2JN").ToString)
                        If stellen_anteil_reduziert2JN = "J" Then stellen_anteil_reduziert2JN = "1" Else stellen_anteil_reduziert2JN = "0"
                        swLE.Write(stellen_anteil_reduziert2JN + "~")
                    Catch ex As Exception
                        stellen_anteil_reduziert2JN = "0"
                        swLE.Write("0~")
                    End Try
                    Try
                        stellen_anteil_reduziert3JN = RemoveLineBreaks(dtrR("DStellenRed3JN").ToString)
                        If stellen_anteil_reduziert3JN = "J" Then stellen_anteil_reduziert3JN = "1" Else stellen_anteil_reduziert3JN = "0"
                        swLE.Write(stellen_anteil_reduziert3JN + "~")
                    Catch ex As Exception
                        stellen_anteil_reduziert3JN = "0"
                        swLE.Write("0~")
                    End Try
                    Try
                        stellen_anteil_reduziert4JN = RemoveLineBreaks(dtrR("DStellenRed4JN").ToString)
                        If stellen_anteil_reduziert4JN = "J" Then stellen_anteil_reduziert4JN = "1" Else stellen_anteil_reduziert4JN = "0"
                        swLE.Write(stellen_anteil_reduziert4JN + "~")
                    Catch ex As Exception
                        stellen_anteil_reduziert4JN = "0"
                        swLE.Write("0~")
                    End Try
                    Try
                        stellen_anteil_reduziert5JN = RemoveLineBreaks(dtrR("DStellenRed5JN").ToString)
                        If stellen_anteil_reduziert5JN = "J" Then stellen_anteil_reduziert5JN = "1" Else stellen_anteil_reduziert5JN = "0"
                        swLE.Write(stellen_anteil_reduziert5JN + "~")
                    Catch ex As Exception
                        stellen_anteil_reduziert5JN = "0"
                        swLE.Write("0~")
                    End Try
                    Try
                        ' The ReduktionVon and ReduktionBis columns are written through ToString
                        ' only, without RemoveLineBreaks(), like the other date columns.
                        Reduk_von1 = dtrR("ReduktionVon1").ToString
                        swLE.Write(Reduk_von1 + "~")
                    Catch ex As Exception
                        Reduk_von1 = ""
                        swLE.Write("~")
                    End Try
                    Try
                        Reduk_von2 = dtrR("ReduktionVon2").ToString
                        swLE.Write(Reduk_von2 + "~")
                    Catch ex As Exception
                        Reduk_von2 = ""
                        swLE.Write("~")
                    End Try
                    Try
                        Reduk_von3 = dtrR("ReduktionVon3").ToString
                        swLE.Write(Reduk_von3 + "~")
                    Catch ex As Exception
                        Reduk_von3 = ""
                        swLE.Write("~")
                    End Try
                    Try
                        Reduk_von4 = dtrR("ReduktionVon4").ToString
                        swLE.Write(Reduk_von4 + "~")
                    Catch ex As Exception
                        Reduk_von4 = ""
                        swLE.Write("~")
                    End Try
                    Try
                        Reduk_von5 = dtrR("ReduktionVon5").ToString
                        swLE.Write(Reduk_von5 + "~")
                    Catch ex As Exception
                        Reduk_von5 = ""
                        swLE.Write("~")
                    End Try
                    Try
                        ' ReduktionBis1 to 5 come after all five ReduktionVon values, as fields
                        ' 106 to 110. The Von and Bis fields of one reduction are therefore five
                        ' apart: ReduktionVon2 is field 102 and ReduktionBis2 is field 107.
                        Reduk_bis1 = dtrR("ReduktionBis1").ToString
                        swLE.Write(Reduk_bis1 + "~")
                    Catch ex As Exception
                        Reduk_bis1 = ""
                        swLE.Write("~")
                    End Try
                    Try
                        Reduk_bis2 = dtrR("ReduktionBis2").ToString
                        swLE.Write(Reduk_bis2 + "~")
                    Catch ex As Exception
                        Reduk_bis2 = ""
                        swLE.Write("~")
                    End Try
                    Try
                        Reduk_bis3 = dtrR("ReduktionBis3").ToString
                        swLE.Write(Reduk_bis3 + "~")
                    Catch ex As Exception
                        Reduk_bis3 = ""
                        swLE.Write("~")
                    End Try
                    Try
                        Reduk_bis4 = dtrR("ReduktionBis4").ToString
                        swLE.Write(Reduk_bis4 + "~")
                    Catch ex As Exception
                        Reduk_bis4 = ""
                        swLE.Write("~")
                    End Try
                    Try
                        Reduk_bis5 = dtrR("ReduktionBis5").ToString
                        swLE.Write(Reduk_bis5 + "~")
                    Catch ex As Exception
                        Reduk_bis5 = ""
                        swLE.Write("~")
                    End Try
                    ' ZusBemErmaes1 is passed to RemoveLineBreaks() as the raw value, while ZusBemErmaes2 to 5
                    ' go through ToString first.
                    Try
                        zusatzbemerk_ermes1 = RemoveLineBreaks(dtrR("ZusBemErmaes1"))
                        swLE.Write(zusatzbemerk_ermes1 + "~")
                    Catch ex As Exception
                        swLE.Write("~")
                    End Try
                    Try
                        zusatzbemerk_ermes2 = RemoveLineBreaks(dtrR("ZusBemErmaes2").ToString)
                        swLE.Write(zusatzbemerk_ermes2 + "~")
                    Catch ex As Exception
                        zusatzbemerk_ermes2 = ""
                        swLE.Write("~")
                    End Try
                    Try
                        zusatzbemerk_ermes3 = RemoveLineBreaks(dtrR("ZusBemErmaes3").ToString)
                        swLE.Write(zusatzbemerk_ermes3 + "~")
                    Catch ex As Exception
                        zusatzbemerk_ermes3 = ""
                        swLE.Write("~")
                    End Try
                    Try
                        zusatzbemerk_ermes4 = RemoveLineBreaks(dtrR("ZusBemErmaes4").ToString)
                        swLE.Write(zusatzbemerk_ermes4 + "~")
                    Catch ex As Exception
                        zusatzbemerk_ermes4 = ""
                        swLE.Write("~")
                    End Try
                    Try
                        zusatzbemerk_ermes5 = RemoveLineBreaks(dtrR("ZusBemErmaes5").ToString)
                        swLE.Write(zusatzbemerk_ermes5 + "~")
                    Catch ex As Exception
                        zusatzbemerk_ermes5 = ""
                        swLE.Write("~")
                    End Try
                    Try
                        ' RedPool1 to 5 are the last tilde-terminated fields, 116 to 120. Only the
                        ' IMPBENID value follows them on the line.
                        PoolRD1 = RemoveLineBreaks(dtrR("RedPool1").ToString)
                        swLE.Write(PoolRD1 + "~")
                    Catch ex As Exception
                        PoolRD1 = ""
                        swLE.Write("~")
                    End Try
                    Try
                        PoolRD2 = RemoveLineBreaks(dtrR("RedPool2").ToString)
                        swLE.Write(PoolRD2 + "~")
                    Catch ex As Exception
                        PoolRD2 = ""
                        swLE.Write("~")
                    End Try
                    Try
                        PoolRD3 = RemoveLineBreaks(dtrR("RedPool3").ToString)
                        swLE.Write(PoolRD3 + "~")
                    Catch ex As Exception
                        PoolRD3 = ""
                        swLE.Write("~")
                    End Try
                    Try
                        PoolRD4 = RemoveLineBreaks(dtrR("RedPool4").ToString)
                        swLE.Write(PoolRD4 + "~")
                    Catch ex As Exception
                        PoolRD4 = ""
                        swLE.Write("~")
                    End Try
                    Try
                        PoolRD5 = RemoveLineBreaks(dtrR("RedPool5").ToString)
                        swLE.Write(PoolRD5 + "~")
                    Catch ex As Exception
                        PoolRD5 = ""
                        swLE.Write("~")
                    End Try


                    ' The line ends with the IMPBENID result for the teacher code, written without
                    ' a trailing tilde, and WriteLine then ends the record. KZ is "" here if
                    ' LehrerKZ was null or unreadable.
                    LEntryS = IMPBENID(KZ)
                    LEntryS = LEntryS

                    ' WriteLine appends the writer's NewLine after the IMPBENID value. By default
                    ' that is Environment.NewLine, which is CR LF on Windows, so each row ends
                    ' with that pair and the next row starts on a new line.
                    swLE.WriteLine(LEntryS)
                Next
            End If

            ' Close flushes the StreamWriter. Until then, the file on disk may lack the last rows.
            swLE.Close()
            lbxInfo.Items.Add("*****Lehrerimport erfolgreich abgeschlossen*****")
            lbxInfo.SetSelected(lbxInfo.Items.Count - 1, True)
        Else
            ' The protocol message is written only while m_ErrMessage is False, and the flag is
            ' then set. Repeated clicks with the file missing log nothing more while the flag
            ' stays True.
            If m_ErrMessage = False Then
                InfoProtokoll("Es ist ein Fehler mit den Lehrer Dateien aufgetreten.")
                m_ErrMessage = True
            End If
        End If

    End Sub


End Class
