' Writes tilde-separated text exports under GetRoot(): the rows of a Laufbahn DataSet go to
' Laufbahn.txt, and the table read from FAECHER.SBF goes to Faecher.txt when btnIMPFächer is
' clicked. Each export creates its file, lets a WriteDef helper write to it first, then appends
' one line per row. Every field on that line ends with "~", and text values pass through
' RemoveLineBreaks so a value cannot split a line. A field that is null or fails to read still
' emits its "~", which keeps column positions the same on every line. Progress and errors appear
' as entries added to lbxInfo.
Imports System
Imports Microsoft.Win32
Imports System.IO
Imports sb.Funktionen

Partial Public Class MasterForm
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Passes the item on to GetWerteliste_wl_schluessel with the fixed second argument "90" and
    ''' returns that call's result unchanged.
    ''' </summary>
    Private Function GetFremdSprache(ByVal SItem As String) As String


        Return GetWerteliste_wl_schluessel(SItem, "90")

    End Function

    ''' <summary>
    ''' ToLower uses the current culture's casing rules, and a Nothing argument throws
    ''' NullReferenceException instead of returning.
    ''' </summary>
    Private Function AnsiLowerCase(ByVal item As String) As String

        Return item.ToLower

    End Function

    ''' <summary>
    ''' Builds each line as seven "~"-terminated fields in the order LAUFBAHNID, KLLEHRERKZ,
    ''' SCHUELERID, KlassenKZ, EintrittKlasse, AustrittKlasse, LaufbahnTxt. Each field has its own
    ''' Try, so one bad column empties only that field. Any error outside those blocks, such as
    ''' failing to create the file, ends the method and adds a message to lbxInfo.
    ''' </summary>
    Private Sub laufbahn(ByVal dsLaufbahn As DataSet)
        Try
            Dim itemLb As DataRow
            Dim sw As StreamWriter
            Dim Inhalt As String
            Dim exABID As Exception
            Dim exKLL As Exception
            Dim exSCHUELERID As Exception
            Dim exKLASSENKZ As Exception
            Dim exEINTRITTKL As Exception
            Dim exAUSTRITTKL As Exception
            Dim exLAUFBAHNTEXT As Exception
            ' File.CreateText overwrites an existing Laufbahn.txt, so every run starts the file
            ' fresh. WriteDefLaufbahn writes before the loop, so its output comes ahead of every
            ' data row.
            sw = File.CreateText(GetRoot() & "Laufbahn.txt")
            WriteDefLaufbahn(sw)

            For Each itemLb In dsLaufbahn.Tables(0).Rows

                ' Reset per row, because the field blocks below only append.
                Inhalt = ""

                Try
                    Inhalt = RemoveLineBreaks(itemLb("LAUFBAHNID").ToString() & "~")
                Catch exABID

                    ' A failed first field still yields one "~", so the second field stays in the
                    ' second column.
                    Inhalt = "~"

                End Try

                Try
                    Inhalt = Inhalt & RemoveLineBreaks(itemLb("KLLEHRERKZ").ToString() & "~")
                Catch exKLL
                    Inhalt = Inhalt & "~"

                End Try


                Try
                    Inhalt = Inhalt & RemoveLineBreaks(itemLb("SCHUELERID").ToString() & "~")
                Catch exSCHUELERID
                    Inhalt = Inhalt & "~"
                End Try

                Try
                    Inhalt = Inhalt & RemoveLineBreaks(itemLb("KlassenKZ").ToString() & "~")
                Catch exKLASSENKZ
                    Inhalt = Inhalt & "~"
                End Try

                Try
                    ' DBNull.ToString gives "", and CDate("") throws InvalidCastException, so an
                    ' empty date falls into the Catch and becomes an empty field. A valid date is
                    ' turned back into text by "&" with the current culture's date format. Unlike
                    ' the text fields, dates do not pass through RemoveLineBreaks.
                    Inhalt = Inhalt & CDate(itemLb("EintrittKlasse").ToString()) & "~"
                Catch exEINTRITTKL
                    Inhalt = Inhalt & "~"
                End Try

                Try
                    Inhalt = Inhalt & CDate(itemLb("AustrittKlasse").ToString()) & "~"

                Catch exAUSTRITTKL
                    Inhalt = Inhalt & "~"
                End Try

                Try
                    Inhalt = Inhalt & RemoveLineBreaks(itemLb("LaufbahnTxt").ToString() & "~")
                Catch exLAUFBAHNTEXT
                    Inhalt = Inhalt & "~"
                End Try

                ' Seven tildes means all seven fields came out empty. Such a row is not written,
                ' so Laufbahn.txt never gets a blank record.
                If Inhalt <> "~~~~~~~" Then
                    sw.WriteLine(Inhalt)
                Else
                    MessageBox.Show("")
                End If


            Next

            ' The writer is closed only on the normal path, which flushes the buffered lines to
            ' disk.
            sw.Close()

        Catch ALB As Exception


            lbxInfo.Items.Add("class Basis sub IMPSchüler1: Fehler bei Laufbahn Schüler" & ALB.Message)

        End Try
    End Sub
    ''' <summary>
    ''' Reads FAECHER.SBF and writes it to Faecher.txt, twelve "~"-terminated fields per line. Rows
    ''' are processed one at a time, and the export can be cancelled between rows.
    ''' </summary>
    Private Sub btnIMPFächer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnIMPFächer.Click
        activateForm(False)
        ' The export runs only if FAECHER.SBF exists in the "\d\" subfolder of the path from
        ' m_Steuerung.GetMerkerSplan. Otherwise the Else branch below warns the user.
        If IO.File.Exists(m_Steuerung.GetMerkerSplan & "\d\" & "FAECHER.SBF") Then


            Dim sw As StreamWriter
            ' CreateText replaces any earlier Faecher.txt. WriteDefFaecher writes before the first
            ' data row.
            sw = File.CreateText(GetRoot() & "Faecher.txt")
            WriteDefFaecher(sw)

            lbxInfo.Items.Add("*****Der Export der Fächer wurde gestartet*****")
            lbxInfo.SetSelected(lbxInfo.Items.Count - 1, True)
            Dim Zähler As Integer
            Dim dsFAECHER As DataSet

            dsFAECHER = New DataSet

            ' A DataTable can belong to only one DataSet, and adding one that already has a parent
            ' throws ArgumentException. Adding a Copy avoids that whatever popIT returns.
            dsFAECHER.Tables.Add(popIT("FAECHER.SBF").Copy)

            Dim ItemFAECHER As DataRow
            Try
                ' With zero rows, Count - 1 is -1, and a negative Maximum throws
                ' ArgumentOutOfRangeException. The Catch then falls back to 10. For five rows the
                ' maximum is 4, and PerformStep stops at the maximum, so the fifth step leaves the
                ' bar full.
                ToolStripProgressBar1.Maximum = dsFAECHER.Tables(0).Rows.Count - 1
            Catch exc As Exception
                Me.ToolStripProgressBar1.Maximum = 10
            End Try

            Me.ToolStripProgressBar1.Step = 1

            Me.ToolStripProgressBar1.Value = 0

            Zähler = 1

            For Each ItemFAECHER In dsFAECHER.Tables(0).Rows
                ' DoEvents lets pending clicks run during the loop. This is what allows
                ' btnAbbrechen's text to change while the export is running.
                Application.DoEvents()

                ' Cancelling is detected only by the button's exact caption, checked once per row.
                ' The early Exit Sub closes the writer, so rows already written stay in the file,
                ' but the final SetSelected at the end of the method is skipped.
                If btnAbbrechen.Text = "abbrechen...." Then
                    ToolStripProgressBar1.Value = 0
                    lbxInfo.Items.Add("*****Der Export der Fächer wurde abgebrochen*****")
                    lbxInfo.SetSelected(lbxInfo.Items.Count - 1, True)
                    sw.Close()

                    Exit Sub
                End If

                Me.ToolStripProgressBar1.PerformStep()
                Dim SQL As String
                Try
                    Dim Kennung As String

                    SQL = "SELECT FAC_FACH_ID, FAC_FACHNAME FROM  APT_FACH WHERE (FAC_FACHNAME = '" & ItemFAECHER("FachKZ") & "')"
                    Dim exFachkz As Exception
                    Dim exExamTitle As Exception
                    Dim exStatiskKZ As Exception
                    Dim exEditlevel As Exception
                    Dim exKennung As Exception
                    Dim exStatSubject As Exception
                    Dim exUeberQuelle As Exception
                    Dim exFachgruppe As Exception
                    Dim exStatGroup As Exception
                    Dim exStandardjn As Exception
                    Dim exBei As Exception
                    Dim exReason As Exception

                    Dim Fachkz As String
                    Dim ExamTitle As String
                    Dim StatiskKZ As String
                    Dim Editlevel As String
                    Dim StatSubject As String
                    Dim Fachgruppe As String
                    Dim StatGroup As String
                    Dim Bei As String
                    Dim Reason As String

                    Try
                        ' Each field is read the same way: DBNull gives "", and a missing column
                        ' makes the row indexer throw ArgumentException, which the Catch also
                        ' turns into "". The "~" is written after every field either way, so the
                        ' column count stays at twelve.
                        If IsDBNull(ItemFAECHER("FachKZ")) Then
                            Fachkz = ""
                        Else
                            Fachkz = RemoveLineBreaks(ItemFAECHER("FachKZ"))
                        End If
                    Catch exFachkz
                        Fachkz = ""

                    End Try

                    ' Field order in Faecher.txt: FachKZ, FachLangName, StatistKZ, Editlevel,
                    ' Kennung, StatistFachName, UnterrichtJN, FremdSpracheJN, Facharten,
                    ' StatReihenfolge, Bemerkung, LehrbereichKZ.
                    sw.Write(Fachkz & "~")

                    Try
                        If IsDBNull(ItemFAECHER("FachLangName")) Then
                            ExamTitle = ""
                        Else
                            ExamTitle = RemoveLineBreaks(ItemFAECHER("FachLangName"))
                        End If
                    Catch exExamTitle
                        ExamTitle = ""

                    End Try

                    sw.Write(ExamTitle & "~")

                    Try
                        If IsDBNull(ItemFAECHER("StatistKZ")) Then
                            StatiskKZ = ""
                        Else

                            StatiskKZ = RemoveLineBreaks(ItemFAECHER("StatistKZ"))
                        End If
                    Catch exStatiskKZ
                        StatiskKZ = ""
                    End Try

                    sw.Write(StatiskKZ & "~")

                    Try
                        If IsDBNull(ItemFAECHER("Editlevel")) Then
                            Editlevel = ""
                        Else

                            Editlevel = RemoveLineBreaks(ItemFAECHER("Editlevel"))
                        End If
                    Catch exEditlevel
                        Editlevel = ""
                    End Try

                    sw.Write(Editlevel & "~")

                    Try
                        If IsDBNull(ItemFAECHER("Kennung")) Then
                            Kennung = ""
                        Else

                            Kennung = RemoveLineBreaks(ItemFAECHER("Kennung"))
                        End If
                    Catch exKennung
                        Kennung = ""
                    End Try

                    sw.Write(Kennung & "~")

                    Try
                        If IsDBNull(ItemFAECHER("StatistFachName")) Then
                            StatSubject = ""
                        Else

                            StatSubject = RemoveLineBreaks(ItemFAECHER("StatistFachName"))
                        End If
                    Catch exStatSubject
                        StatSubject = ""
                    End Try

                    sw.Write(StatSubject & "~")

                    Dim UnterrichtJN As String

                    ' Yes/no columns become digits: only the value "J" gives "1". Any other value,
                    ' such as "N", as well as DBNull or a read error, gives "0", so this field is
                    ' never empty.
                    Try
                        If IsDBNull(ItemFAECHER("UnterrichtJN")) Then
                            UnterrichtJN = "0"
                        Else

                            UnterrichtJN = RemoveLineBreaks(ItemFAECHER("UnterrichtJN"))
                            If UnterrichtJN = "J" Then
                                UnterrichtJN = "1"
                            Else
                                UnterrichtJN = "0"
                            End If
                        End If
                    Catch exUeberQuelle
                        UnterrichtJN = "0"
                    End Try

                    sw.Write(UnterrichtJN & "~")

                    Dim FremdSpracheJN As String

                    ' Same J-to-1, otherwise-0 mapping as UnterrichtJN.
                    Try
                        If IsDBNull(ItemFAECHER("FremdSpracheJN")) Then
                            FremdSpracheJN = "0"
                        Else

                            FremdSpracheJN = RemoveLineBreaks(ItemFAECHER("FremdSpracheJN"))
                            If FremdSpracheJN = "J" Then
                                FremdSpracheJN = "1"
                            Else
                                FremdSpracheJN = "0"
                            End If
                        End If
                    Catch exFachgruppe
                        FremdSpracheJN = "0"
                    End Try

                    sw.Write(FremdSpracheJN & "~")

                    Try
                        If IsDBNull(ItemFAECHER("Facharten")) Then
                            Fachgruppe = ""
                        Else

                            Fachgruppe = RemoveLineBreaks(ItemFAECHER("Facharten"))
                        End If
                    Catch exStatGroup
                        Fachgruppe = ""
                    End Try

                    sw.Write(Fachgruppe & "~")

                    Try
                        If IsDBNull(ItemFAECHER("StatReihenfolge")) Then
                            StatGroup = ""
                        Else

                            StatGroup = RemoveLineBreaks(ItemFAECHER("StatReihenfolge"))
                        End If

                    Catch exStandardjn
                        StatGroup = ""

                    End Try

                    sw.Write(StatGroup & "~")

                    Try
                        If IsDBNull(ItemFAECHER("Bemerkung")) Then
                            Bei = ""
                        Else

                            Bei = RemoveLineBreaks(ItemFAECHER("Bemerkung"))
                        End If
                    Catch exBei
                        Bei = ""
                    End Try

                    sw.Write(Bei & "~")

                    Try
                        If IsDBNull(ItemFAECHER("LehrbereichKZ")) Then
                            Reason = ""
                        Else

                            Reason = RemoveLineBreaks(ItemFAECHER("LehrbereichKZ"))
                        End If
                    Catch exReason
                        Reason = ""
                    End Try

                    ' WriteLine adds the line break after the last "~", so each row ends with a
                    ' trailing tilde.
                    sw.WriteLine(Reason & "~")

                    SQL = "INSERT INTO APT_FACH(FAC_FACHNAME, FAC_SCHULART, FAC_KLASSENSTUFE, FAC_WO_STD, " & _
                    "FAC_KENNZEICHEN, FAC_STATISTKZ, FAC_EDITLEVEL, " & _
                    "FAC_KENNUNG, FAC_STATIST_FACHNAME, FAC_UNTERRICHT_JN, FAC_FREMDSPRACHE_JN, FAC_ARTEN, " & _
                    "FAC_STAT_REIHENFOLGE, FAC_BEMERKUNG, FAC_LEHRBEREICH_KZ" & _
                    ") VALUES (" & _
                     "'" & ExamTitle & "'" & ", " & "'" & "" & "'" & ", " & _
                    "'" & "" & "'" & ", " & "'" & "" & "'" & ", " & _
                      "'" & Fachkz & "'" & ", " & _
                      "'" & StatiskKZ & "'" & ", " & _
                      "'" & Editlevel & "'" & ", " & _
                        "'" & Kennung & "'" & ", " & _
                        "'" & StatSubject & "'" & "," & UnterrichtJN & "," & FremdSpracheJN & ", " & _
                                            "'" & Fachgruppe & "'" & ", " & _
                                           "'" & StatGroup & "'" & ", " & _
                           "'" & Bei & "'" & ", " & _
                                    "'" & Reason & "'" & _
                                    ")"

                    ' The info line is added only if every write above succeeded. An error
                    ' anywhere in the row jumps to the empty Catch, so that row gets no message.
                    lbxInfo.Items.Add("Das Fach: " & ItemFAECHER("FachKZ") & "  wurde erstellt")
                    lbxInfo.SetSelected(lbxInfo.Items.Count - 1, True)
                    SQL = "SELECT FAC_FACH_ID, FAC_KENNZEICHEN FROM  APT_FACH WHERE (FAC_KENNZEICHEN = '" & Fachkz & "')"

                Catch exc As Exception

                End Try

                Zähler = Zähler + 1
            Next

            sw.Close()
        Else
            ' The warning appears only while m_ErrMessage is False, and showing it sets the flag.
            ' Later clicks therefore stay silent unless the flag is cleared.
            If m_ErrMessage = False Then
                MessageBox.Show("Sie haben ihre S-Plan-Dateien noch nicht importiert")
                m_ErrMessage = True
            End If
        End If
        ' Selecting the last entry scrolls lbxInfo so the newest message is visible.
        lbxInfo.SetSelected(lbxInfo.Items.Count - 1, True)
    End Sub

End Class
