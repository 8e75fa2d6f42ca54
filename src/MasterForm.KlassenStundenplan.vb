' Builds one timetable XML file per class and date from converted SPlan tables when the export is
' started. It first requires five SBF files under the SPlan directory, deletes and recreates
' XML\STP under GetRoot(), and loads the tables through popIT into separate DataSets. Each usable
' SPLANDAT row becomes one teaching unit: its block code is looked up in BLKENN to get a list of
' school weeks, each week is found in KALENDER, and the row's day offset from that week's Monday
' gives the date. For each such date the unit is added to the file for that class and date, which
' is either read back if it exists or started from MusterSTP.xml. Progress goes to lbxInfo,
' InfoProtokoll and FehlerProtokoll, and the loop checks the cancel button's caption before each
' row.
Imports System.IO
Imports sbfreader.reader
Partial Public Class MasterForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole export on the UI thread. Application.DoEvents inside the row loop lets other
    ''' UI events, such as the cancel button, be handled while rows are processed. Errors with a
    ''' single day file are logged and skipped, while errors elsewhere in the loop end the export
    ''' with a message box.
    ''' </summary>
    Private Sub btnGENSTPKlassen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        lbxInfo.Items.Add("*****Der Export der Stundenpläne wurde gestartet*****")
        Me.InfoProtokoll("*****Der Export der Stundenpläne wurde gestartet*****")
        lbxInfo.Items.Add("löschen von vorhandenen Stundenplänen...")
        Me.InfoProtokoll("löschen von vorhandenen Stundenplänen...")
        lbxInfo.SetSelected(lbxInfo.Items.Count - 1, True)
        ' Counts calendar weeks that had no KALENDER row, across all rows and weeks, so only the
        ' first such miss is written to the error log.
        Dim Fehlerzaehler As Integer = 0
        ' All five SPlan tables must exist under the d subfolder. If any one is missing, control
        ' goes to the message box at the end and nothing is deleted.
        Dim existiert As Boolean = File.Exists(m_Steuerung.GetMerkerSplan & "\d\BLKENN.SBF") And File.Exists(m_Steuerung.GetMerkerSplan & "\d\SPLANDAT.SBF") And File.Exists(m_Steuerung.GetMerkerSplan & "\d\LABVER.SBF") And File.Exists(m_Steuerung.GetMerkerSplan & "\d\KALENDER.SBF") And File.Exists(m_Steuerung.GetMerkerSplan & "\d\SCHULDAT.SBF")
        If existiert = True Then
            Try
                ' An existing output folder is deleted recursively and recreated, so files from an
                ' earlier run cannot mix with new ones. If Delete throws, for example on a locked
                ' file, the export stops before any table is read.
                existiert = Directory.Exists(GetRoot() & "XML\STP")
                If existiert = True Then
                    Directory.Delete(GetRoot() & "XML\STP", True)
                    Directory.CreateDirectory(GetRoot() & "XML\STP")
                    lbxInfo.Items.Add("Verzeichnis XML\STP erstellt")
                    Me.InfoProtokoll("Verzeichnis XML\STP erstellt")
                    Me.lbxInfo.SetSelected(Me.lbxInfo.Items.Count - 1, True)
                Else
                    Directory.CreateDirectory(GetRoot() & "XML\STP")
                    lbxInfo.Items.Add("Verzeichnis XML\STP erstellt")
                    Me.InfoProtokoll("Verzeichnis XML\STP erstellt")
                    Me.lbxInfo.SetSelected(Me.lbxInfo.Items.Count - 1, True)
                End If
            Catch ex As Exception
                Me.lbxInfo.Items.Add("Fehler beim löschen des bestehenden Verzeichnisses (.../XML/STP) und dessen Inhalt." & vbNewLine & ex.Message)
                Me.FehlerProtokoll("class Basis sub btnGENKlassen1: Fehler beim löschen des bestehenden Verzeichnisses (.../XML/STP) und dessen Inhalt." & vbNewLine & ex.Message)
                Exit Sub
            End Try
            lbxInfo.Items.Add("alte Stundenpläne wurden gelöscht")
            Me.InfoProtokoll("alte Stundenpläne wurden gelöscht")
            Me.activateForm(False)
            Dim dsSchuldat As DataSet = New DataSet
            ' Each table from popIT is copied into its own DataSet. Copy returns a table that
            ' belongs to no DataSet, which Tables.Add requires.
            dsSchuldat.Tables.Add(popIT("SCHULDAT.SBF").Copy)
            Dim Beginn As Date = dsSchuldat.Tables(0).Rows(0)("BeginnSchJahr")
            dsSchuldat = Nothing
            Dim dsBlkenn As DataSet = New DataSet
            dsBlkenn.Tables.Add(popIT("BLKENN.SBF").Copy)
            Dim dsLabver As DataSet = New DataSet
            dsLabver.Tables.Add(popIT("LABVER.SBF").Copy)
            Dim dsSplandat As DataSet = New DataSet
            dsSplandat.Tables.Add(popIT("SPLANDAT.SBF").Copy)
            Dim dsKalender As DataSet = New DataSet
            dsKalender.Tables.Add(popIT("KALENDER.SBF").Copy)

            Me.InfoProtokoll("relevante SPlan - Dateien wurden eingelesen.")
            ' The outer Try covers the whole row loop. Any uncaught exception, such as a
            ' non-numeric Tag or week number, stops the export and skips the success message.
            Try
                Try
                    ' The progress bar takes one step per SPLANDAT row. The fallback maximum of 10
                    ' is used only if reading the row count throws.
                    Me.ToolStripProgressBar1.Maximum = dsSplandat.Tables(0).Rows.Count
                Catch ex As Exception
                    Me.ToolStripProgressBar1.Maximum = 10
                End Try
                Me.ToolStripProgressBar1.Value = 0
                Me.ToolStripProgressBar1.Step = 1
                Dim myDr As DataRow
                Dim schuldr As DataRow
                Dim StringWochenTypen, tmpMyWochenTyp, strTag, strStunde, strWertung, strKlasse, strFach, strRaum, strBlock, strUDX As String
                Dim dblWertung As Double
                Dim strZeitVon, strZeitBis As Date
                Dim strLehrerInhib As String
                Dim _strLehrerId As String = ""
                Dim blqu As Boolean
                For Each myDr In dsSplandat.Tables(0).Rows
                    ' Cancellation is signalled only by the button's caption. The check runs at
                    ' the start of each row, so a row already started is finished first.
                    If btnAbbrechen.Text = "abbrechen...." Then
                        Me.lbxInfo.Items.Add("Vorgang wurde abgebrochen !!! ")
                        Me.InfoProtokoll("Vorgang wurde abgebrochen !!! ")
                        Me.lbxInfo.SetSelected(Me.lbxInfo.Items.Count - 1, True)
                        Exit Sub
                    End If
                    Application.DoEvents()
                    Me.ToolStripProgressBar1.PerformStep()
                    If IsDBNull(myDr("Tag")) Then strTag = "" Else strTag = CStr(myDr("Tag"))
                    If IsDBNull(myDr("Stunde")) Then
                        strStunde = ""
                        Me.lbxInfo.Items.Add("Stundenangabe ist Leer!!-> Datensatz nicht verwertbar")
                    Else
                        strStunde = CStr(myDr("Stunde"))
                    End If

                    If IsDBNull(myDr("LehrerKZ")) Then
                        strLehrerInhib = ""
                        Me.lbxInfo.Items.Add("LehrerKZ ist Leer!!-> Datensatz nicht verwertbar")
                    Else
                        strLehrerInhib = CStr(myDr("LehrerKz"))
                    End If
                    dblWertung = 0.0
                    If IsDBNull(myDr("BerechFaktKlass")) Then
                        dblWertung = 0.0
                        Me.lbxInfo.Items.Add("Wertung ist Leer!!")
                    Else
                        ' CDbl parses with the current culture. Turning "1.5" into "1,5" makes it
                        ' read as 1.5 where the comma is the decimal separator.
                        strWertung = CStr(myDr("BerechFaktKlass"))
                        strWertung = strWertung.Replace(".", ",")
                        dblWertung = CDbl(strWertung)
                    End If
                    If IsDBNull(myDr("KlassenKZ")) Then
                        strKlasse = ""
                        Me.lbxInfo.Items.Add("Klassenname ist Leer!!-> Datensatz nicht verwertbar")
                    Else
                        strKlasse = CStr(myDr("KlassenKZ"))
                        Dim validKlasse As String
                        ' namegueltig may return a changed name, and that returned value is used
                        ' from here on because the class name becomes a folder and file name
                        ' below.
                        validKlasse = Me.namegueltig(strKlasse)
                        If validKlasse <> strKlasse Then
                            Me.lbxInfo.Items.Add("Klassenname ungültig" & strKlasse)
                            Me.lbxInfo.Items.Add("neuer Klassenname = " & validKlasse)
                            Me.lbxInfo.SetSelected(Me.lbxInfo.Items.Count - 1, True)
                            strKlasse = validKlasse
                        End If
                    End If
                    ' A row reported above as not usable is skipped.
                    If strStunde = "" Or strLehrerInhib = "" Or strKlasse = "" Then Continue For
                    If IsDBNull(myDr("FachKZ")) Then strFach = "" Else strFach = CStr(myDr("FachKZ"))
                    If IsDBNull(myDr("RaumNr")) Then strRaum = "" Else strRaum = CStr(myDr("RaumNr"))
                    ' BlockKennung selects the week list in BLKENN. An empty value is not skipped
                    ' and still goes through the lookup below.
                    If IsDBNull(myDr("BlockKennung")) Then strBlock = "" Else strBlock = CStr(myDr("BlockKennung"))
                    Dim strNameQuery As String = "qryRaumParaRaumKurzName"
                    Dim strPara As String = "200|" & strNameQuery & "|300|1|400|1|600|splandatRaum|610|1|620|" & strRaum
                    Dim strRaumID As Integer = 0
                    strNameQuery = "qryFACParaFachname"
                    strPara = "200|" & strNameQuery & "|300|1|400|1|600|splandatFachKZ|610|1|620|" & strFach
                    Dim strFachID As String = CStr(0)

                    Dim strKursID As String = CStr(0)
                    strNameQuery = "qryKURParaFACIdKURName"
                    strPara = "200|" & strNameQuery & "|300|1|400|1|600|FachID|610|1|620|" & strFachID & "|600|KursName|610|1|620|" & strFach & "-KURS"
                    strNameQuery = "updateKURParaKURRaumKurseID"
                    strPara = "200|" & strNameQuery & "|300|1|400|1|600|RaumID|610|1|620|" & CStr(strRaumID) & "|600|KursID|610|1|620|" & strKursID

                    strNameQuery = "qryLehrerParaKuerzel"
                    strPara = "200|" & strNameQuery & "|300|1|400|1|600|LehrerKZ|610|1|620|" & strLehrerInhib
                    ' The teacher abbreviation is also written as the LehrerID of each unit, and
                    ' the class name serves as the class ID.
                    _strLehrerId = strLehrerInhib
                    strNameQuery = "qryKLAParaKLAName"
                    strPara = "200|" & strNameQuery & "|300|1|400|1|600|LehrerKZ|610|1|620|" & strKlasse
                    Dim strKlassenID As String = strKlasse

                    If Not blqu = True Then

                        strNameQuery = "qryLKKParaLERIdKURIdKLAId"
                        strPara = "200|" & strNameQuery & "|300|1|400|1|600|LehrerID|610|1|620|" & _strLehrerId & "|600|KursID|610|1|620|" & strKursID & "|600|KlassenID|610|1|620|" & strKlassenID
                        If IsDBNull(myDr("SPLANDATID")) Then strUDX = "" Else strUDX = CStr(myDr("SPLANDATID"))
                        ' Each class gets its own subfolder under XML\STP, created the first time
                        ' one of its rows passes this point.
                        If Not System.IO.Directory.Exists(GetRoot() & "XML\STP\" & strKlasse) = True Then
                            Directory.CreateDirectory(GetRoot() & "XML\STP\" & strKlasse)
                            lbxInfo.Items.Add("Verzeichnis XML\STP\" & strKlasse & " erstellt")
                            Me.InfoProtokoll("Verzeichnis XML\STP\" & strKlasse & " erstellt")
                            Me.lbxInfo.SetSelected(Me.lbxInfo.Items.Count - 1, True)
                        Else
                        End If

                        ' Takes the Wochen value of the first BLKENN row whose Kennung equals the
                        ' block code and whose Wochen is not null. A null Kennung fails the String
                        ' conversion, and the export then ends through the outer catch.
                        StringWochenTypen = ""
                        For Each schuldr In dsBlkenn.Tables(0).Rows
                            tmpMyWochenTyp = schuldr("Kennung")
                            If tmpMyWochenTyp = strBlock Then
                                If Not IsDBNull(schuldr("Wochen")) Then
                                    StringWochenTypen = schuldr("Wochen")
                                    Exit For
                                End If
                            End If
                        Next
                        ' Without a week list the row produces no unit, and the gap is only
                        ' logged.
                        If StringWochenTypen = "" Then
                            Me.InfoProtokoll("Fehler: in der Tabelle blkenn wurde keine entsprechende Wochenkennung gefunden für:" & strBlock)
                        Else
                            ' Wochen holds school-week numbers separated by commas, so "1,3,5"
                            ' gives three weeks, each handled on its own. Each part must convert
                            ' with CInt.
                            Dim arrWochenTypen() As String = StringWochenTypen.Split(",")
                            Dim strSW As String
                            For Each strSW In arrWochenTypen
                                Dim intZaehler As Integer = 0
                                ' intZaehler records the result of the calendar lookup. It is -1
                                ' when the week begins on a Monday, the number of days stepped
                                ' back to reach Monday otherwise (a Sunday start gives 6), and 0
                                ' when no row has this week number. strZeitVon ends on that Monday
                                ' and strZeitBis on the week's DatumEnde.
                                For Each schuldr In dsKalender.Tables(0).Rows
                                    intZaehler = 0
                                    If CInt(schuldr("SW")) = CInt(strSW) Then
                                        strZeitVon = schuldr("DatumBeginn")
                                        strZeitBis = schuldr("DatumEnde")
                                        If strZeitVon.DayOfWeek = DayOfWeek.Monday Then
                                            intZaehler = -1
                                            Exit For
                                        Else
                                            Do While strZeitVon.DayOfWeek <> DayOfWeek.Monday
                                                strZeitVon = strZeitVon.AddDays(-1)
                                                intZaehler += 1
                                            Loop
                                        End If
                                        Exit For
                                    End If
                                Next
                                Dim myUE As DataRow
                                ' A missing week is counted, and from the second miss on it is not
                                ' logged again. The intZaehler test below keeps anything from
                                ' being written for it.
                                If intZaehler = 0 Then

                                    Fehlerzaehler += 1
                                    If Fehlerzaehler > 1 Then
                                        'NICHTs ausgeben Fehler Wiederholt sich ja nur
                                    Else
                                        Me.FehlerProtokoll("Fehler: In der Tabelle Kalender für Schulwoche: " & strSW & " keine Entsprechung gefunden." & vbNewLine & "Bitte beachten Sie die Protokolle.")
                                    End If


                                End If
                                ' A fresh DataSet for each week keeps the tables of one day's file
                                ' out of the next.
                                Dim ds As New DataSet
                                If Not System.IO.Directory.Exists(GetRoot() & "XML\STP\" & strKlasse) = True Then
                                    Directory.CreateDirectory(GetRoot() & "XML\STP\" & strKlasse)
                                End If
                                ' Moves from Monday to the lesson day: Tag 1 stays on Monday and
                                ' Tag 5 adds 4 days to reach Friday. An empty Tag fails CDbl and
                                ' ends the export.
                                strZeitVon = strZeitVon.AddDays(CDbl(strTag) - 1)
                                ' Tag is the day offset from the week's Monday, so Tag 1 is
                                ' Monday. Days before the calendar week's real start are
                                ' skipped by intZaehler < Tag, and days after DatumEnde by the
                                ' second test. Example: with intZaehler 2, Tag 1 and 2 are
                                ' skipped and Tag 3 (Wednesday) is written. A Monday start
                                ' (-1) lets every day through; a week without calendar row (0)
                                ' writes nothing.
                                If intZaehler <> 0 And intZaehler < CDbl(strTag) And strZeitBis >= strZeitVon Then
                                    ' There is one file per class and date, named from the class
                                    ' and the short date string, so all units of that day collect
                                    ' in the same file.
                                    Dim DateiExistiert As Boolean = File.Exists(GetRoot() & "XML\STP\" & strKlasse & "\" & strKlasse & " " & strZeitVon.ToShortDateString & ".xml")
                                    If DateiExistiert = True Then
                                        Try
                                            ds.ReadXml(GetRoot() & "XML\STP\" & strKlasse & "\" & strKlasse & " " & strZeitVon.ToShortDateString & ".xml")
                                            myUE = ds.Tables("Unterrichtseinheit").NewRow
                                            myUE("Stunde") = strStunde
                                            myUE("KursID") = ""
                                            myUE("KursName") = strFach
                                            myUE("LehrerID") = _strLehrerId
                                            myUE("LehrerName") = strLehrerInhib
                                            myUE("RaumName") = strRaum
                                            myUE("Status") = "wiegeplant"
                                            myUE("Bemerkung") = "-"
                                            myUE("Betreuung") = "-"
                                            myUE("UEGewichtung") = dblWertung
                                            ' verifyUE decides whether an equal unit already sits
                                            ' in the table. On True the unit is only reported and
                                            ' the file is left unchanged.
                                            If Not verifyUE(ds.Tables("Unterrichtseinheit"), myUE) Then
                                                ' The unit is tied to the file's first TagDerKlasse
                                                ' row, the day record, before it is added. The whole
                                                ' file is then rewritten.
                                                myUE.SetParentRow(ds.Tables("TagDerKlasse").Rows(0))
                                                ds.Tables("Unterrichtseinheit").Rows.Add(myUE)
                                                ds.AcceptChanges()
                                                ds.WriteXml(GetRoot() & "XML\STP\" & strKlasse & "\" & strKlasse & " " & strZeitVon.ToShortDateString & ".xml")
                                            Else
                                                Me.InfoProtokoll(" Unterrichtseinheit ist bereits vorhanden " & " FachKZ: " & strFach & " LehrerKZ: " & strLehrerInhib & " KlassenKZ: " & strKlasse)
                                                Me.lbxInfo.Items.Add(" Unterrichtseinheit ist bereits vorhanden " & strFach & " " & strLehrerInhib)
                                                Me.lbxInfo.SetSelected(Me.lbxInfo.Items.Count - 1, True)
                                            End If
                                        Catch ex As Exception
                                            ' A failure with one day file is logged, and the loop
                                            ' goes on with the next week.
                                            Me.FehlerProtokoll("Fehler beim erstellen des XML Files " & " FachKZ: " & strFach & " LehrerKZ: " & strLehrerInhib & " KlassenKZ: " & strKlasse & "*************" & strZeitVon.ToShortDateString & vbNewLine & ex.Message)
                                            Me.lbxInfo.Items.Add("*********+Fehler beim erstellen des XML Files " & strKlasse & " " & strZeitVon.ToShortDateString & "*************" & vbNewLine & ex.Message)
                                            Me.lbxInfo.SetSelected(Me.lbxInfo.Items.Count - 1, True)
                                        End Try
                                    Else
                                        Try
                                            ' New files start from MusterSTP.xml in the program
                                            ' folder. That file has to supply the TagDerKlasse and
                                            ' Unterrichtseinheit tables and at least one unit row.
                                            ds.ReadXml(Application.StartupPath & "\MusterSTP.xml")
                                            Dim myTag As DataRow = ds.Tables("TagDerKlasse").Rows(0)
                                            myTag("KlassenName") = strKlasse
                                            strNameQuery = "qryKLAParaKLAName"
                                            strPara = "200|" & strNameQuery & "|300|1|400|1|600|KlassenKZ|610|1|620|" & strKlasse
                                            ' Setting KlassenID is wrapped on its own, so a
                                            ' failure there is only logged and the file is still
                                            ' written.
                                            Try
                                                myTag("KlassenID") = strKlasse
                                            Catch ex As Exception
                                                Me.FehlerProtokoll("Keine Klasse in DB zugeordnet für: " & strKlasse)
                                            End Try
                                            myTag("Datum") = strZeitVon.ToShortDateString
                                            myUE = ds.Tables("Unterrichtseinheit").NewRow
                                            myUE("Stunde") = strStunde
                                            myUE("KursID") = ""
                                            myUE("KursName") = strFach
                                            myUE("LehrerID") = _strLehrerId
                                            myUE("LehrerName") = strLehrerInhib
                                            myUE("RaumName") = strRaum
                                            myUE("Status") = "wiegeplant"
                                            myUE("Bemerkung") = "-"
                                            myUE("Betreuung") = "-"
                                            myUE("UEGewichtung") = dblWertung
                                            ' The new unit is appended after the template's rows,
                                            ' so index 0 below still refers to the template's own
                                            ' unit.
                                            myUE.SetParentRow(ds.Tables("TagDerKlasse").Rows(0))
                                            ds.Tables("Unterrichtseinheit").Rows.Add(myUE)
                                            ' Marks the template's first unit as deleted.
                                            ' AcceptChanges then removes it, so the saved file
                                            ' holds only the unit from this row.
                                            ds.Tables("Unterrichtseinheit").Rows(0).Delete()

                                            ds.AcceptChanges()
                                            ds.WriteXml(GetRoot() & "XML\STP\" & strKlasse & "\" & strKlasse & " " & strZeitVon.ToShortDateString & ".xml")
                                        Catch ex As Exception
                                            Me.FehlerProtokoll("*********+Fehler beim Zugriff auf XML File*************" & vbNewLine & ex.Message)
                                            Me.lbxInfo.Items.Add("*********+Fehler beim Zugriff auf XML File*************" & vbNewLine & ex.Message)
                                            Me.lbxInfo.SetSelected(Me.lbxInfo.Items.Count - 1, True)
                                        End Try
                                    End If

                                End If
                            Next
                        End If
                    Else
                        ' Resets the flag and reports the teacher abbreviation as missing, and
                        ' this row produces no units.
                        blqu = False
                        Me.lbxInfo.Items.Add("Das LehrerKürzel " & strLehrerInhib & " ist nicht vorhanden." & vbNewLine & "Haben Sie die Lehrer schon importiert?")
                        Me.lbxInfo.SetSelected(Me.lbxInfo.Items.Count - 1, True)
                        Me.FehlerProtokoll("Das LehrerKürzel " & strLehrerInhib & " ist nicht in der Datenbank vorhanden.")
                    End If

                Next
            Catch ex As Exception
                ' Any exception from the row loop lands here, so row problems such as a bad Tag
                ' value appear as the general message about unusable data.
                MessageBox.Show("Es befinden sich keine verwertbaren Daten in der Tabelle SPlandat" & vbNewLine & "Es können keine Stundenpläne importiert werden.")
                Me.lbxInfo.Items.Add("***Erstellen der Stundenpläne für Klassen  nicht möglich.*******")
                Me.InfoProtokoll("***Erstellen der Stundenpläne für Klassen nicht möglich.*******" & vbNewLine & ex.Message)
                Exit Sub
            End Try
        Else
            MessageBox.Show("Sie müssen zuerst SPlan Tabellen konvertieren.")
            Exit Sub
        End If
        ' Reached once the loop finishes without an uncaught exception, even when rows were
        ' skipped or single files failed.
        lbxInfo.Items.Add("***Erstellen der Stundenpläne für Klassen erfolgreich abgeschlossen.*******")
        Me.InfoProtokoll("***Erstellen der Stundenpläne für Klassen erfolgreich abgeschlossen.*******")
        Me.lbxInfo.SetSelected(Me.lbxInfo.Items.Count - 1, True)
    End Sub
End Class
