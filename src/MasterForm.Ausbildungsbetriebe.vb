' Exports the training companies from the S-Plan company table into a tilde-separated text file
' named Betriebe.txt, one company per line. The click handler disables the form controls and
' checks that an import took place and that FIRMA.SBF exists. It then reads the table through
' popIT, writes the header via WriteDefBetriebe and walks the rows. Each column is cleaned of line
' breaks, gets a default for null, and J/N flags become 1 or 0. Derived columns follow the raw
' ones: a leader name filled from the trainer names, three lookup IDs and the house number taken
' from the street. Progress and each company name are shown in the progress bar and list box, and
' the loop checks the cancel button caption at the start of every row.
Option Strict Off
Option Explicit On

Imports System.IO
Imports SBFReader

Partial Public Class MasterForm
    Inherits System.Windows.Forms.Form

#Region "Ausbildungsbetriebe exportieren"
    'Ausbildungsbetriebe exportieren
    'exportiert einen Ausbildungsbetrieb mit allen zugehörigen Daten pro Zeile
    Private Sub btnImpAusbildungsbetr_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnImpAusbildungsbetr.Click
        ' Declared before the Try so that the outer Catch can close a file that was already
        ' created when a later step fails; it stays Nothing on every path that never reaches
        ' File.CreateText, which is why the Catch tests it first.
        Dim sw_Datei As StreamWriter = Nothing
        Try
            'die Buttons werden deaktiviert
            activateForm(False)
            Dim a_DS As New DataSet
            Dim str_Pfad As String = GetRoot()
            ' Counts the rows handled, starting at 1; it is increased only after a record has been
            ' completed with WriteLine.
            Dim int_nodeIndex As Integer = 1
            Dim int_BetrNr As Integer
            'eine Datentabelle SCHULDAT wird eingelesen, falls nötig, um die Betriebsnummer herauszubekommen
            Try
                Dim str_SQLText As String
                Dim dt_Tab As DataTable
                str_SQLText = "SELECT APT_DIENSTSTELLENNUMMER FROM  APT_SCHULDAT"
                ' Only the first row of APT_SCHULDAT is read. A missing table (Nothing), an empty
                ' table or a value that CInt cannot convert all raise an exception, and the catch
                ' sets the number to 0 instead of stopping the export.
                dt_Tab = m_DS_Referenzlisten.Tables("APT_SCHULDAT")
                int_BetrNr = CInt(dt_Tab.Rows(0)("APT_DIENSTSTELLENNUMMER"))
            Catch exc As Exception
                int_BetrNr = 0
            End Try
            'ist der Export ok -> dann start
            If Me.importOK = True Then
                'wenn S-Plan an der angegeben Stelle vorhanden ist, dann
                If File.Exists(m_Steuerung.GetMerkerSplan & "\d\FIRMA.SBF") Then
                    'Datentabelle Ausbildungsbetriebe wird eingelesen
                    a_DS.Tables.Add(popIT("FIRMA.SBF").Copy)
                    ' GetRoot() is joined directly to the file name, so its result must already
                    ' end with a path separator. File.CreateText creates Betriebe.txt or
                    ' overwrites an existing one, writing UTF-8.
                    sw_Datei = File.CreateText(GetRoot() & "Betriebe.txt")
                    'schreibt die Feldnamen der Betriebsdefinition in eine Datei
                    Me.WriteDefBetriebe(sw_Datei)
                    'die Datenzeilen und ihre Werte werden eingetragen
                    'die Maximum Len der Progressbar wird ermittelt
                    Try
                        ' Maximum is the row count minus one while PerformStep runs before each
                        ' row. With 50 rows the bar reaches 49 on the 49th row, and the 50th step
                        ' is clamped at Maximum. An empty table gives -1, which the progress bar
                        ' rejects with an exception, so the catch falls back to 10.
                        ToolStripProgressBar1.Maximum = a_DS.Tables(0).Rows.Count() - 1
                    Catch exc As Exception
                        ToolStripProgressBar1.Maximum = 10
                    End Try

                    ' Step 1 makes the bar advance once per row. Resetting Value to 0 matters when
                    ' an earlier run left the bar filled.
                    ToolStripProgressBar1.Step = 1
                    ToolStripProgressBar1.Value = 0
                    ' Each iteration writes exactly one record. Every column block emits its value
                    ' followed by "~", and on failure still emits the separator, so the later
                    ' columns keep their positions. The record is ended only by the WriteLine at
                    ' the bottom of the loop.
                    For Each dr As DataRow In a_DS.Tables(0).Rows
                        ToolStripProgressBar1.PerformStep()
                        ' DoEvents lets pending UI messages run, including a click on the cancel
                        ' button. Without it the caption check below could not see a change while
                        ' this loop holds the UI thread.
                        Application.DoEvents()
                        Dim str_Hausnummer As String = ""
                        Dim str_Ortsteilfeld As String = ""
                        Dim STR_ORT_TMP As String = ""
                        Dim hlp01, hlp02, hlp03, hlp04, hlp05, hlp06, hlp07, hlp08, hlp09, hlp10 As String
                        Dim hlp11, hlp12, hlp13, hlp14, hlp15, hlp16, hlp17, hlp18, hlp20, hlp22 As String
                        Dim hlp23, hlp24, hlp25, hlp26, hlp27, hlp28, hlp30, hlp31, hlp32, hlp33 As String
                        Dim hlp34, hlp35, hlp36, hlp37, hlp38, hlp39, hlp41, hlp42, hlp43, hlp44 As String
                        Dim hlp47, hlp56, hlp58, hlp61 As String
                        'ist der Export abgebrochen worden -> beenden
                        If btnAbbrechen.Text = "abbrechen...." Then
                            ToolStripProgressBar1.Value = 0
                            Me.lbxInfo.Items.Add("*****Der Export der Ausbildungsbetriebe wurde abgebrochen*****")
                            Me.lbxInfo.SetSelected(Me.lbxInfo.Items.Count - 1, True)
                            sw_Datei.Close()
                            Exit Sub
                        End If
                        Try
                            ' FirmaId is the first column. A null id is written as "0", and any
                            ' exception, such as a missing column, also writes "0~", so a line
                            ' never starts with an empty id.
                            If IsDBNull(dr("FirmaId")) Then
                                hlp01 = "0"
                            Else
                                ' RemoveLineBreaks keeps each value on one physical line. This
                                ' matters because a record ends only at WriteLine: a value with an
                                ' embedded line break would split one company over two lines and
                                ' shift every column after it.
                                hlp01 = Me.RemoveLineBreaks(dr("FirmaId"))
                            End If
                            sw_Datei.Write(hlp01 & "~")
                        Catch exc As Exception
                            sw_Datei.Write("0~")
                        End Try
                        'verkettet die Spaltenwerte mit Trennzeichen
                        Try
                            If IsDBNull(dr("FirmenName1")) Then
                                hlp02 = ""
                            Else
                                hlp02 = Me.RemoveLineBreaks(dr("FirmenName1"))
                            End If
                            sw_Datei.Write(hlp02 & "~")
                            ' Only the first company name is logged, and only after it has been
                            ' written. SetSelected on the last item scrolls the list box so that
                            ' the newest entry stays visible.
                            Me.lbxInfo.Items.Add("Betrieb " & hlp02 & " wurde hinzugefügt !")
                            Me.lbxInfo.SetSelected(Me.lbxInfo.Items.Count - 1, True)
                        Catch exc As Exception
                            hlp02 = ""
                            sw_Datei.Write("~")
                        End Try
                        Try
                            If IsDBNull(dr("FirmenName2")) Then
                                hlp03 = ""
                            Else
                                hlp03 = Me.RemoveLineBreaks(dr("FirmenName2"))
                            End If
                            sw_Datei.Write(hlp03 & "~")
                        Catch exc As Exception
                            hlp03 = ""
                            sw_Datei.Write("~")
                        End Try
                        Try
                            If IsDBNull(dr("FirmenName3")) Then
                                hlp04 = ""
                            Else
                                hlp04 = Me.RemoveLineBreaks(dr("FirmenName3"))
                            End If
                            sw_Datei.Write(hlp04 & "~")
                        Catch exc As Exception
                            hlp04 = ""
                            sw_Datei.Write("~")
                        End Try
                        Try
                            If IsDBNull(dr("Strasse")) Then
                                hlp16 = ""
                            Else
                                ' The house number is taken from the raw street value before RemoveLineBreaks is
                                ' applied. It is written only as the last column of the line. If
                                ' Strasse is null it stays "".
                                hlp16 = dr("Strasse")
                                str_Hausnummer = HausNr(hlp16)
                                hlp16 = Me.RemoveLineBreaks(hlp16)
                                str_Hausnummer = Me.RemoveLineBreaks(str_Hausnummer)
                            End If
                            sw_Datei.Write(hlp16 & "~")
                        Catch exc As Exception
                            hlp16 = ""
                            sw_Datei.Write("~")
                        End Try
                        Try
                            If IsDBNull(dr("PLZ")) Then
                                hlp20 = ""
                            Else
                                hlp20 = Me.RemoveLineBreaks(dr("PLZ"))
                            End If
                            sw_Datei.Write(hlp20 & "~")
                        Catch exc As Exception
                            hlp20 = ""
                            sw_Datei.Write("~")
                        End Try
                        Try
                            If IsDBNull(dr("Bemerkung")) Then
                                hlp23 = ""
                            Else
                                hlp23 = Me.RemoveLineBreaks(dr("Bemerkung"))
                            End If
                            sw_Datei.Write(hlp23 & "~")
                        Catch exc As Exception
                            hlp23 = ""
                            sw_Datei.Write("~")
                        End Try
                        Try
                            ' The cleaned ArbeitsamtsBez text stays in hlp26 for the GetAABezirkID
                            ' lookup at the end of the record. Every path through this block
                            ' assigns it, including the catch, so the lookup never sees a value
                            ' from the previous company.
                            If IsDBNull(dr("ArbeitsamtsBez")) Then
                                hlp26 = ""
                            Else
                                hlp26 = Me.RemoveLineBreaks(dr("ArbeitsamtsBez"))
                            End If
                            sw_Datei.Write(hlp26 & "~")
                        Catch exc As Exception
                            hlp26 = ""
                            sw_Datei.Write("~")
                        End Try
                        Try
                            ' The J/N flags become "1" only when RemoveLineBreaks returns exactly "J". Null and
                            ' every other value become "0". The same rule applies to AusbilderJN,
                            ' VerlagJN, LieferantJN, SchuleJN, KammerJN, FoerderVerJN and
                            ' sonstigeJN.
                            If IsDBNull(dr("IHKJN")) Then
                                hlp27 = "0"
                            Else
                                ' Any value other than "J", for example "N", gives "0". Unlike the
                                ' null case, an exception here writes an empty field and not "0".
                                ' The resulting "1" or "0" in hlp27, not the raw IHK text, is what
                                ' GetKammerbezirkID receives later.
                                hlp27 = Me.RemoveLineBreaks(dr("IHKJN"))
                                If hlp27 = "J" Then
                                    hlp27 = "1"
                                Else
                                    hlp27 = "0"
                                End If
                            End If
                            sw_Datei.Write(hlp27 & "~")
                        Catch exc As Exception
                            hlp27 = "0"
                            sw_Datei.Write("~")
                        End Try
                        ' VB keeps the value of a loop-local variable that has no initializer from
                        ' one iteration to the next. Without this reset, a company whose place
                        ' yields no second element would inherit the Ortsteil of the previous
                        ' company, because the inner catch leaves hlp30 untouched.
                        hlp30 = ""
                        Try
                            If IsDBNull(dr("Ort")) Then
                                STR_ORT_TMP = ""
                            Else
                                ' getOrtsteil returns an array whose element 0 is written as the
                                ' Ort column and whose element 1, if present, becomes the Ortsteil
                                ' column. A one-element array makes ort_tmp(1) throw; the inner
                                ' catch swallows that, and the Ortsteil stays empty from the reset
                                ' above.
                                Dim ort_tmp() As String = Tools.getOrtsteil(dr("Ort"))
                                STR_ORT_TMP = Me.RemoveLineBreaks(ort_tmp(0))
                                Try
                                    If ort_tmp(1) = "" Then
                                        hlp30 = ""
                                    Else
                                        hlp30 = Me.RemoveLineBreaks(ort_tmp(1))
                                    End If
                                Catch ex As Exception
                                    'No second member... so don't touch the hlp30 variable...
                                End Try
                            End If
                            ' Ort and Ortsteil go out in a single Write, so the catch below must
                            ' write two separators to keep the column count unchanged.
                            sw_Datei.Write(STR_ORT_TMP & "~" & hlp30 & "~")
                        Catch exc As Exception
                            STR_ORT_TMP = ""
                            hlp30 = ""
                            sw_Datei.Write("~~")
                        End Try
                        Try
                            If IsDBNull(dr("Postfach")) Then
                                hlp31 = ""
                            Else
                                hlp31 = Me.RemoveLineBreaks(dr("Postfach"))
                            End If
                            sw_Datei.Write(hlp31 & "~")
                        Catch exc As Exception
                            hlp31 = ""
                            sw_Datei.Write("~")
                        End Try
                        Try
                            If IsDBNull(dr("PLZ_Postfach")) Then
                                hlp32 = ""
                            Else
                                hlp32 = Me.RemoveLineBreaks(dr("PLZ_Postfach"))
                            End If
                            sw_Datei.Write(hlp32 & "~")
                        Catch exc As Exception
                            hlp32 = ""
                            sw_Datei.Write("~")
                        End Try
                        Try
                            ' The cleaned Land text in hlp34 is kept for the GetStaatsAngehID2
                            ' lookup at the end of the record. Like hlp26, it is assigned on every
                            ' path, so it always belongs to the current company.
                            If IsDBNull(dr("Land")) Then
                                hlp34 = ""
                            Else
                                hlp34 = Me.RemoveLineBreaks(dr("Land"))
                            End If
                            sw_Datei.Write(hlp34 & "~")
                        Catch exc As Exception
                            hlp34 = ""
                            sw_Datei.Write("~")
                        End Try
                        Try
                            If IsDBNull(dr("AusbilderJN")) Then
                                hlp42 = "0"
                            Else
                                hlp42 = Me.RemoveLineBreaks(dr("AusbilderJN"))
                                If hlp42 = "J" Then
                                    hlp42 = "1"
                                Else
                                    hlp42 = "0"
                                End If
                            End If
                            sw_Datei.Write(hlp42 & "~")
                        Catch exc As Exception
                            hlp42 = "0"
                            sw_Datei.Write("~")
                        End Try
                        Try
                            If IsDBNull(dr("TelefonZentrale")) Then
                                hlp43 = ""
                            Else
                                hlp43 = Me.RemoveLineBreaks(dr("TelefonZentrale"))
                            End If
                            sw_Datei.Write(hlp43 & "~")
                        Catch exc As Exception
                            hlp43 = ""
                            sw_Datei.Write("~")
                        End Try
                        Try
                            If IsDBNull(dr("TelefaxZentrale")) Then
                                hlp47 = ""
                            Else
                                hlp47 = Me.RemoveLineBreaks(dr("TelefaxZentrale"))
                            End If
                            sw_Datei.Write(hlp47 & "~")
                        Catch exc As Exception
                            hlp47 = ""
                            sw_Datei.Write("~")
                        End Try
                        Try
                            If IsDBNull(dr("eMail")) Then
                                hlp58 = ""
                            Else
                                hlp58 = Me.RemoveLineBreaks(dr("eMail"))
                            End If
                            sw_Datei.Write(hlp58 & "~")
                        Catch exc As Exception
                            hlp58 = ""
                            sw_Datei.Write("~")
                        End Try
                        Try
                            If IsDBNull(dr("VerlagJN")) Then
                                hlp61 = "0"
                            Else
                                hlp61 = Me.RemoveLineBreaks(dr("VerlagJN"))
                                If hlp61 = "J" Then
                                    hlp61 = "1"
                                Else
                                    hlp61 = "0"
                                End If
                            End If
                            sw_Datei.Write(hlp61 & "~")
                        Catch exc As Exception
                            hlp61 = "0"
                            sw_Datei.Write("~")
                        End Try
                        Try
                            If IsDBNull(dr("LieferantJN")) Then
                                hlp10 = "0"
                            Else
                                hlp10 = Me.RemoveLineBreaks(dr("LieferantJN"))
                                If hlp10 = "J" Then
                                    hlp10 = "1"
                                Else
                                    hlp10 = "0"
                                End If
                            End If
                            sw_Datei.Write(hlp10 & "~")
                        Catch exc As Exception
                            hlp10 = "0"
                            sw_Datei.Write("~")
                        End Try
                        Try
                            If IsDBNull(dr("SchuleJN")) Then
                                hlp17 = "0"
                            Else
                                hlp17 = Me.RemoveLineBreaks(dr("SchuleJN"))
                                If hlp17 = "J" Then
                                    hlp17 = "1"
                                Else
                                    hlp17 = "0"
                                End If
                            End If
                            sw_Datei.Write(hlp17 & "~")
                        Catch exc As Exception
                            hlp17 = "0"
                            sw_Datei.Write("~")
                        End Try
                        Try
                            If IsDBNull(dr("KammerJN")) Then
                                hlp08 = "0"
                            Else
                                hlp08 = Me.RemoveLineBreaks(dr("KammerJN"))
                                If hlp08 = "J" Then
                                    hlp08 = "1"
                                Else
                                    hlp08 = "0"
                                End If
                            End If
                            sw_Datei.Write(hlp08 & "~")
                        Catch exc As Exception
                            hlp08 = "0"
                            sw_Datei.Write("~")
                        End Try
                        Try
                            If IsDBNull(dr("FoerderVerJN")) Then
                                hlp09 = "0"
                            Else
                                hlp09 = Me.RemoveLineBreaks(dr("FoerderVerJN"))
                                If hlp09 = "J" Then
                                    hlp09 = "1"
                                Else
                                    hlp09 = "0"
                                End If
                            End If
                            sw_Datei.Write(hlp09 & "~")
                        Catch exc As Exception
                            hlp09 = "0"
                            sw_Datei.Write("~")
                        End Try
                        Try
                            If IsDBNull(dr("sonstigeJN")) Then
                                hlp18 = "0"
                            Else
                                hlp18 = Me.RemoveLineBreaks(dr("sonstigeJN"))
                                If hlp18 = "J" Then
                                    hlp18 = "1"
                                Else
                                    hlp18 = "0"
                                End If
                            End If
                            sw_Datei.Write(hlp18 & "~")
                        Catch exc As Exception
                            hlp18 = "0"
                            sw_Datei.Write("~")
                        End Try
                        Try
                            If IsDBNull(dr("InternetAdresse")) Then
                                hlp36 = ""
                            Else
                                hlp36 = Me.RemoveLineBreaks(dr("InternetAdresse"))
                            End If
                            sw_Datei.Write(hlp36 & "~")
                        Catch exc As Exception
                            hlp36 = ""
                            sw_Datei.Write("~")
                        End Try
                        'hier soll die Wert der Sektionssuchbegriffe in die Spalten: Baubranche; Metallbranche etc.
                        'übertragen werden
                        Try
                            If IsDBNull(dr("SuchbegriffName")) Then
                                hlp44 = ""
                            Else
                                hlp44 = Me.RemoveLineBreaks(dr("SuchbegriffName"))
                            End If
                            sw_Datei.Write(hlp44 & "~")
                        Catch exc As Exception
                            hlp44 = ""
                            sw_Datei.Write("~")
                        End Try
                        ' SuchbegriffName and SuchbegriffBran end up as two consecutive plain text
                        ' columns, with null written as an empty field.
                        Try
                            If IsDBNull(dr("SuchbegriffBran")) Then
                                hlp41 = ""
                            Else
                                hlp41 = Me.RemoveLineBreaks(dr("SuchbegriffBran"))
                            End If
                            sw_Datei.Write(hlp41 & "~")
                        Catch exc As Exception
                            hlp41 = ""
                            sw_Datei.Write("~")
                        End Try
                        Try
                            If IsDBNull(dr("Anrede")) Then
                                hlp05 = ""
                            Else
                                hlp05 = Me.RemoveLineBreaks(dr("Anrede"))
                            End If
                            sw_Datei.Write(hlp05 & "~")
                        Catch exc As Exception
                            hlp05 = ""
                            sw_Datei.Write("~")
                        End Try
                        'die Namen der FirmenLeiter in eine Liste aufnehmen
                        hlp06 = Me.RemoveLineBreaks(dr("NameFirmenleite").ToString)
                        ' ToString turns a DBNull into an empty string, so these six names need no
                        ' IsDBNull branch. They also have no Try, so a missing column raises to
                        ' the outer catch. That ends the whole export and leaves the rows written
                        ' before it in the file.
                        hlp07 = Me.RemoveLineBreaks(dr("NameAusbild1").ToString)
                        hlp11 = Me.RemoveLineBreaks(dr("NameAusbild2").ToString)
                        hlp12 = Me.RemoveLineBreaks(dr("NameAusbild3").ToString)
                        hlp13 = Me.RemoveLineBreaks(dr("NameAusbild4").ToString)
                        hlp14 = Me.RemoveLineBreaks(dr("NameAusbild5").ToString)
                        'die Firmenleiter wird in der Reihenfolge Firmenleiter; Ausbildver1; -2; -3;-4; -5 gleich besetzt
                        If hlp06 = "" Then
                            ' When the leader name is empty, the leader column takes the first
                            ' non-empty name in the order trainer 1 to 5. Example: leader and
                            ' trainer 1 empty, trainer 2 filled: the leader column gets trainer
                            ' 2's name, and that name appears again in trainer 2's own column
                            ' further on. If all six are empty, the column stays empty.
                            If Not hlp07 = "" Then
                                hlp06 = hlp07
                            ElseIf Not hlp11 = "" Then
                                hlp06 = hlp11
                            ElseIf Not hlp12 = "" Then
                                hlp06 = hlp12
                            ElseIf Not hlp13 = "" Then
                                hlp06 = hlp13
                            ElseIf Not hlp14 = "" Then
                                hlp06 = hlp14
                            End If
                        End If
                        Try
                            sw_Datei.Write(hlp06 & "~")
                        Catch exc As Exception
                            sw_Datei.Write("~")
                        End Try
                        Try
                            ' From here on the fields have no IsDBNull branch. What
                            ' RemoveLineBreaks does with a DBNull decides the written value, and
                            ' any exception writes only an empty field.
                            hlp33 = Me.RemoveLineBreaks(dr("DurchFleiter"))
                            sw_Datei.Write(hlp33 & "~")
                        Catch exc As Exception
                            sw_Datei.Write("~")
                        End Try
                        'die Namen der Ausbildungsverantwortlichen als Textliste in die Datei schreiben
                        Try
                            ' The trainer names and their direct-dial numbers alternate: name 1,
                            ' DurchwahlAB1, name 2, DurchwahlAB2 and so on up to 5. The names are
                            ' the values prepared above, and the leader fallback does not change
                            ' them.
                            sw_Datei.Write(hlp07 & "~")
                        Catch exc As Exception
                            sw_Datei.Write("~")
                        End Try
                        Try
                            hlp38 = Me.RemoveLineBreaks(dr("DurchwahlAB1"))
                            sw_Datei.Write(hlp38 & "~")
                        Catch exc As Exception
                            sw_Datei.Write("~")
                        End Try
                        Try
                            sw_Datei.Write(hlp11 & "~")
                        Catch exc As Exception
                            sw_Datei.Write("~")
                        End Try
                        Try
                            hlp28 = Me.RemoveLineBreaks(dr("DurchwahlAB2"))
                            sw_Datei.Write(hlp28 & "~")
                        Catch exc As Exception
                            sw_Datei.Write("~")
                        End Try
                        Try
                            sw_Datei.Write(hlp12 & "~")
                        Catch exc As Exception
                            sw_Datei.Write("~")
                        End Try
                        Try
                            hlp39 = Me.RemoveLineBreaks(dr("DurchwahlAB3"))
                            sw_Datei.Write(hlp39 & "~")
                        Catch exc As Exception
                            sw_Datei.Write("~")
                        End Try
                        Try
                            sw_Datei.Write(hlp13 & "~")
                        Catch exc As Exception
                            sw_Datei.Write("~")
                        End Try
                        Try
                            hlp35 = Me.RemoveLineBreaks(dr("DurchwahlAB4"))
                            sw_Datei.Write(hlp35 & "~")
                        Catch exc As Exception
                            sw_Datei.Write("~")
                        End Try
                        Try
                            sw_Datei.Write(hlp14 & "~")
                        Catch exc As Exception
                            sw_Datei.Write("~")
                        End Try
                        Try
                            hlp25 = Me.RemoveLineBreaks(dr("DurchwahlAB5"))
                            sw_Datei.Write(hlp25 & "~")
                        Catch exc As Exception
                            sw_Datei.Write("~")
                        End Try
                        Try
                            ' The remarks follow in a fixed order: the leader first, then trainers
                            ' 1 to 5, each as its own column.
                            hlp56 = Me.RemoveLineBreaks(dr("BemLeiter"))
                            sw_Datei.Write(hlp56 & "~")
                        Catch exc As Exception
                            sw_Datei.Write("~")
                        End Try
                        Try
                            hlp15 = Me.RemoveLineBreaks(dr("BemAusb1"))
                            sw_Datei.Write(hlp15 & "~")
                        Catch exc As Exception
                            sw_Datei.Write("~")
                        End Try
                        Try
                            hlp22 = Me.RemoveLineBreaks(dr("BemAusb2"))
                            sw_Datei.Write(hlp22 & "~")
                        Catch exc As Exception
                            sw_Datei.Write("~")
                        End Try
                        Try
                            hlp24 = Me.RemoveLineBreaks(dr("BemAusb3"))
                            sw_Datei.Write(hlp24 & "~")
                        Catch exc As Exception
                            sw_Datei.Write("~")
                        End Try
                        Try
                            ' hlp36 was already written as the InternetAdresse column, so reusing
                            ' it for BemAusb4 does not change any earlier column of this record.
                            hlp36 = Me.RemoveLineBreaks(dr("BemAusb4"))
                            sw_Datei.Write(hlp36 & "~")
                        Catch exc As Exception
                            sw_Datei.Write("~")
                        End Try
                        Try
                            hlp37 = Me.RemoveLineBreaks(dr("BemAusb5"))
                            sw_Datei.Write(hlp37 & "~")
                        Catch exc As Exception
                            sw_Datei.Write("~")
                        End Try
                        ' int_ID is reused for all three lookups. Each result is written right
                        ' after its own lookup, so the reuse never mixes them.
                        Dim int_ID As Integer
                        Try
                            'schreibt die Standards der Felder mit Pflichteingabe weg
                            int_ID = Me.GetAABezirkID(hlp26)
                            sw_Datei.Write(int_ID.ToString & "~")
                        Catch exc As Exception
                            sw_Datei.Write("~")
                        End Try
                        Try
                            'schreibt die Standards der Felder mit Pflichteingabe weg
                            int_ID = Me.GetKammerbezirkID(hlp27)
                            sw_Datei.Write(int_ID.ToString & "~")
                            int_ID = Me.GetStaatsAngehID2(hlp34)
                            sw_Datei.Write(int_ID.ToString & "~")
                        Catch exc As Exception
                            sw_Datei.Write("~")
                        End Try
                        Try
                            ' WriteLine ends the record. The house number is therefore the last
                            ' column, and every line still ends with "~" before the line break.
                            ' str_Hausnummer has an initializer, so a company without a street
                            ' gets an empty house number rather than the previous company's.
                            sw_Datei.WriteLine(str_Hausnummer & "~")
                        Catch exc As Exception
                            sw_Datei.WriteLine("~")
                        End Try

                        int_nodeIndex = int_nodeIndex + 1
                    Next
                    ' On normal completion the file is closed here. The cancel path and the outer
                    ' catch close it on their own.
                    sw_Datei.Close()
                Else
                    ' m_ErrMessage prevents the hint from being shown again after it has appeared
                    ' once. This method only ever sets it to True, so later clicks in the same
                    ' state skip the message.
                    If Not Me.m_ErrMessage Then
                        System.Windows.Forms.MessageBox.Show("Sie haben ihre S-Plan-Dateien(Firma) noch nicht importiert")
                        Me.m_ErrMessage = True
                    End If
                End If
            Else
                ' If importOK is not True, no file is created and nothing is exported. The same
                ' one-time flag governs this hint, so only the first of the two hints ever
                ' appears.
                If Not Me.m_ErrMessage Then
                    System.Windows.Forms.MessageBox.Show("Sie haben ihre S-Plan-Dateien(GesamtImport) noch nicht importiert")
                    Me.m_ErrMessage = True
                End If
            End If
        Catch ex As Exception
            ' Every error not handled per field ends up here, such as reading FIRMA.SBF, creating
            ' the file or a missing column. It is logged with its cause, the file is closed and
            ' the export stops.
            If Not sw_Datei Is Nothing Then sw_Datei.Close()
            ' The protocol entry joins a fixed text about missing data with the exception message,
            ' so the real cause can be read from the appended message whatever triggered the
            ' failure.
            InfoProtokoll("Es sind keine Daten für den Ausbildungsbetriebe-Export vorhanden." & vbCrLf & ex.Message)
        End Try
    End Sub
#End Region
End Class
