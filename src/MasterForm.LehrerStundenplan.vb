' Builds one schedule file per teacher and day by inverting the class schedules. The teacher list
' is first reloaded from the teacher table into lbxLehrer. Then, for each teacher with an
' abbreviation, the folder XML\STP\<abbreviation> is wiped, every day file of every class folder
' is scanned, and each lesson whose LehrerID equals the teacher's ID is appended to that teacher's
' file for the same date. A teacher's day file that doesn't exist yet is started from the
' MusterSTP.xml template, so teacher files reuse the class schedule layout with the class put
' where the teacher normally stands.
Partial Public Class MasterForm
    Inherits System.Windows.Forms.Form

#Region "Lehrerfunktionen"
    Private Sub btnGENLehrerSTP_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim zählerFehler As Integer
        ' The generator depends on the list being reloaded first, because it iterates
        ' lbxLehrer.Items and not the table directly.
        btnLehrereinlesen_Click(sender, e)
        Dim StundenDS As New DataSet
        ' Copy gives a table this DataSet can own, since a DataTable that already belongs to
        ' another DataSet can't be added.
        StundenDS.Tables.Add(popIT("KLASSEN.SBF").Copy)
        If lbxLehrer.Items.Count > 0 Then
            'form deaktivieren
            activateForm(False)
            'progressbar anpassen
            Try
                ' Count is at least 1 here, so the maximum is Count - 1 (0 for a single teacher);
                ' the bar steps once per teacher that has an abbreviation.
                ToolStripProgressBar1.Maximum = lbxLehrer.Items.Count - 1
            Catch exc As Exception
                ToolStripProgressBar1.Maximum = 10
            End Try
            ToolStripProgressBar1.Step = 1
            ToolStripProgressBar1.Value = 0
            'stundenplandir entfernen -aufräumen
            Dim objo As New objLehrer()
            ' Counts every teacher file written, whether a row was appended or a new file was
            ' started.
            Dim unregFiles As Int64 = 0
            For Each objo In lbxLehrer.Items
                ' A teacher without abbreviation has no folder of his own; XML\STP itself is kept.
                If objo.Kürzel = "" Then Continue For
                ' Deleting the folder recursively and creating it again removes every file from an
                ' earlier run; the append logic further down would otherwise add to stale rows.
                If System.IO.Directory.Exists(GetRoot() & "XML\STP\" & objo.Kürzel) Then
                    System.IO.Directory.Delete(GetRoot() & "XML\STP\" & objo.Kürzel, True)
                    System.IO.Directory.CreateDirectory(GetRoot() & "XML\STP\" & objo.Kürzel)
                Else
                    System.IO.Directory.CreateDirectory(GetRoot() & "XML\STP\" & objo.Kürzel)
                End If

                InfoProtokoll("Ordner" & objo.Kürzel & " für: " & objo.Name & " , " & objo.VorName & "  wurde erstellt")
                lbxInfo.Items.Add("Ordner" & objo.Kürzel & " für: " & objo.Name & " , " & objo.VorName & "  wurde erstellt")
                lbxInfo.SetSelected(lbxInfo.Items.Count - 1, True)
                ToolStripProgressBar1.PerformStep()
                ' The DoEvents calls keep the form responsive and are what allow the cancel
                ' button's caption to change while this loop runs.
                Application.DoEvents()

                ' Each teacher scans every class row, so the work grows with teachers × classes ×
                ' day files.
                For Each dri As DataRow In StundenDS.Tables(0).Rows

                    Try
                        'vorgang abbrechen auf anwort hin
                        If btnAbbrechen.Text = "abbrechen...." Then
                            lbxInfo.Items.Add("Vorgang Lehrerimport wurde abgebrochen !!! ")
                            InfoProtokoll("Vorgang Lehrerimport wurde abgebrochen !!! ")
                            lbxInfo.SetSelected(lbxInfo.Items.Count - 1, True)
                            Exit Sub
                        End If
                        ' The cleaned name (klasse) is used as the folder name and stored in
                        ' LehrerName, while the raw abbreviation (klassenKZ) goes into LehrerID,
                        ' so teacher files list classes in the columns that class files use for
                        ' teachers.
                        Dim klasse = namegueltig(dri("KlassenKZ"))
                        Dim klassenKZ As String = dri("KlassenKZ")
                        'prüfen ob verzeichnis exestiert
                        If System.IO.Directory.Exists(GetRoot() & "XML\STP\" & klasse) Then
                            Dim klassenDateien = System.IO.Directory.GetFiles(GetRoot() & "XML\STP\" & klasse)
                            For Each klassenDatei As String In klassenDateien
                                Dim txmlds As New DataSet
                                ' A file that can't be read, or that has no TagDerKlasse row, is
                                ' logged and skipped, and the next file of the class is scanned.
                                Try
                                    If System.IO.File.Exists(klassenDatei) Then
                                        txmlds.ReadXml(klassenDatei)
                                        Application.DoEvents()
                                        ' The date of the first day row names the target file, so
                                        ' lessons of the same date from different classes end up
                                        ' in one file, e.g. teacher AB and Datum value D give
                                        ' XML\STP\AB\AB D.xml.
                                        Dim datum As String = txmlds.Tables("TagDerKlasse").Rows(0)("Datum")
                                        'nachschauen ob lehrer enthalten ist

                                        For Each Dris As DataRow In txmlds.Tables("Unterrichtseinheit").Rows
                                            Try
                                                ' ID and Kürzel both come from LehrerKZ in
                                                ' btnLehrereinlesen_Click, so this compares the
                                                ' class file's teacher field with the teacher
                                                ' abbreviation.
                                                If Dris("LehrerID") = objo.ID Then 'zeile hinzufügen

                                                    Dim newds As New DataSet

                                                    'Schreiben des mods stundenplanes
                                                    Dim str As String = GetRoot() & "XML\STP\" & objo.Kürzel & "\" & objo.Kürzel & " " & datum & ".xml"
                                                    If System.IO.File.Exists(str) Then
                                                        newds.ReadXml(str)
                                                        Dim newdr As DataRow = newds.Tables("Unterrichtseinheit").NewRow
                                                        newdr("Stunde") = Dris("Stunde")
                                                        newdr("KursID") = Dris("KursID")
                                                        newdr("KursName") = Dris("KursName")
                                                        newdr("LehrerID") = klassenKZ
                                                        newdr("LehrerName") = klasse
                                                        newdr("RaumName") = Dris("RaumName")
                                                        newdr("Status") = "wiegeplant"
                                                        newdr("Bemerkung") = "-"
                                                        newdr("Betreuung") = "-"
                                                        newdr("UEGewichtung") = Dris("UEGewichtung")


                                                        If verifyUE(newds.Tables("Unterrichtseinheit"), newdr) = False Then 'stunde nur einmal einfügen
                                                            ' The new lesson is attached to the file's single
                                                            ' day row; SetParentRow relies on the relation
                                                            ' between the two tables that the loaded XML
                                                            ' defines.
                                                            newdr.SetParentRow(newds.Tables("TagDerKlasse").Rows(0))
                                                            newds.Tables("Unterrichtseinheit").Rows.Add(newdr)
                                                            newds.AcceptChanges()


                                                            ' The whole file is rewritten after each appended
                                                            ' lesson, so the file on disk is always complete
                                                            ' even if a later row fails.
                                                            newds.WriteXml(str)
                                                            unregFiles += 1

                                                        Else
                                                            lbxInfo.Items.Add("Lehrer Unterrichtseinheit ist bereits vorhanden " & objo.Kürzel & " -Klasse- " & klasse)
                                                            lbxInfo.SetSelected(lbxInfo.Items.Count - 1, True)
                                                            InfoProtokoll("Lehrer Unterrichtseinheit ist bereits vorhanden " & objo.Kürzel & " -Klasse- " & klasse & ":" & str)
                                                        End If

                                                    Else 'klassenstundenplandatei nicht vorhanden
                                                        ' The template is read from the program folder, not
                                                        ' from the data root, and its day row is overwritten
                                                        ' with the date and the teacher.
                                                        newds.ReadXml(Application.StartupPath & "\MusterSTP.xml")
                                                        newds.Tables("TagDerKlasse").Rows(0)("Datum") = datum
                                                        newds.Tables("TagDerKlasse").Rows(0)("Klassenname") = objo.Kürzel
                                                        newds.Tables("TagDerKlasse").Rows(0)("KlassenID") = objo.ID

                                                        Dim newdr As DataRow = newds.Tables("Unterrichtseinheit").NewRow
                                                        newdr("Stunde") = Dris("Stunde")
                                                        newdr("KursID") = Dris("KursID")
                                                        newdr("KursName") = Dris("KursName")
                                                        newdr("LehrerID") = klassenKZ
                                                        newdr("LehrerName") = klasse
                                                        newdr("RaumName") = Dris("RaumName")
                                                        newdr("Status") = "wiegeplant"
                                                        newdr("Bemerkung") = "-"
                                                        newdr("Betreuung") = "-"
                                                        newdr("UEGewichtung") = Dris("UEGewichtung")

                                                        newdr.SetParentRow(newds.Tables("TagDerKlasse").Rows(0))
                                                        newds.Tables("Unterrichtseinheit").Rows.Add(newdr)
                                                        ' Rows(0) is the first row of the table, which is
                                                        ' the template's own lesson when the template holds
                                                        ' one; after this delete and AcceptChanges, only the
                                                        ' copied lesson is kept.
                                                        newds.Tables("Unterrichtseinheit").Rows(0).Delete()
                                                        newds.AcceptChanges()


                                                        newds.WriteXml(str)
                                                        InfoProtokoll("Lehrer File erstellt für Lehrer- " & objo.Kürzel & " -Datum- " & datum)
                                                        lbxInfo.Items.Add("Lehrer File erstellt für Lehrer- " & objo.Kürzel & " -Datum- " & datum)
                                                        lbxInfo.SetSelected(lbxInfo.Items.Count - 1, True)
                                                        unregFiles += 1

                                                    End If

                                                End If

                                            Catch exc As Exception
                                                ' An error on one lesson row is logged, and the loop
                                                ' goes on with the next row of the same file.
                                                FehlerProtokoll("class Basis sub btnGENLEHRERSTP 1: " & vbCrLf & exc.Message)
                                                lbxInfo.Items.Add("class Basis sub btnGENLEHRERSTP 1: : " & exc.Message)
                                                lbxInfo.SetSelected(lbxInfo.Items.Count - 1, True)
                                            End Try
                                        Next
                                    End If
                                Catch exc As Exception
                                    FehlerProtokoll("class Basis sub btnGENLEHRERSTP 2:" & objo.Kürzel & " " & objo.ID & vbCrLf & exc.Message)
                                End Try

                            Next

                        Else 'klassenverzeichnis nicht vorhanden
                            lbxInfo.Items.Add("Sie haben die Klasse: " & klasse & "in die DB importiert aber noch keinen Stundenplan für sie generiert !!!")
                            lbxInfo.SetSelected(lbxInfo.Items.Count - 1, True)
                            InfoProtokoll("Sie haben die Klasse: " & klasse & "in die DB importiert aber noch keinen Stundenplan für sie generiert !!!")
                            ' The counter is declared for the whole method and never reset, and
                            ' each teacher visits every class again, so one class without a folder
                            ' counts once per teacher; with ten teachers and a single such class,
                            ' the warning appears at the tenth teacher.
                            zählerFehler += 1
                            ' The warning fires only when the count equals exactly 10, so it is
                            ' shown at most once per run.
                            If zählerFehler = 10 Then

                                Dim Antw As MessageBoxButtons
                                Antw = MessageBox.Show("Sie haben für mehrere Klassen noch keinen Stundenplan generiert!!! " & vbCrLf & _
                                                       " Vielleicht sollten Sie Abbrechen und dies nachholen" & vbCrLf & _
                                                       "Andernfalls ist dies als Hinweis auf Datensatzleichen zu werten", _
                                                       "Achtung!", MessageBoxButtons.OKCancel)
                                If Antw = MessageBoxButtons.AbortRetryIgnore Then
                                    Exit Sub
                                End If
                            End If
                        End If
                    Catch exc As Exception
                        ' Errors on a class row outside the file loop are logged with the
                        ' teacher's abbreviation and ID, and the next class row is processed.
                        FehlerProtokoll("class Basis sub btnGENLEHRERSTP 3:" & objo.Kürzel & " " & objo.ID & vbCrLf & exc.Message)
                    End Try

                Next
            Next

            ' This message is written whenever the loops complete without cancelling, even if
            ' errors were logged on the way.
            lbxInfo.Items.Add("Lehrer Stundenpläne wurden erfolgreich erstellt")
            InfoProtokoll("Lehrer Stundenpläne wurden erfolgreich erstellt")
            lbxInfo.SetSelected(lbxInfo.Items.Count - 1, True)

        Else
        End If

    End Sub
#End Region
#Region "lehrereinlesen"
    ''' <summary>
    ''' Rebuilds lbxLehrer from the teacher table, one objLehrer per row; the generator above reads
    ''' teachers only from this list.
    ''' </summary>
    Private Sub btnLehrereinlesen_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim StundenDS As New DataSet
        StundenDS.Tables.Add(popIT("_EHRER.SBF").Copy)
        lbxLehrer.Items.Clear()

        For Each dri As DataRow In StundenDS.Tables(0).Rows
            Dim lehrer As New objLehrer
            Try
                ' DBNull.ToString gives an empty string, so a row without LehrerKZ yields a
                ' teacher with empty ID and Kürzel, which the generator skips.
                lehrer.ID = dri("LehrerKZ").ToString
                lehrer.Name = dri("LehrerName").ToString
                lehrer.VorName = dri("LehrerVorname").ToString
                lehrer.Kürzel = dri("LehrerKZ").ToString
                ' Titel is left at the default of objLehrer when the official title is null.
                If IsDBNull(dri("LehrerAmtsBez")) = False Then
                    lehrer.Titel = dri("LehrerAmtsBez").ToString
                End If


            Catch exc As Exception
                MessageBox.Show("btnLehrereinlesen_Click" & exc.Message)
                FehlerProtokoll("class Basis sub Mailsmanuellabholen_ClickFehler Lehrer init:" & lehrer.Kürzel & " " & lehrer.ID & " " & lehrer.Name & " " & lehrer.VorName)
            End Try

            ' The add sits outside the Try, so a row that throws part way through is still listed,
            ' holding only the fields assigned before the error.
            lbxLehrer.Items.Add(lehrer)
        Next

    End Sub
#End Region

End Class
