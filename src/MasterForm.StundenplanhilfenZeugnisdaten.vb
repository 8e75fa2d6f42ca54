' Works on a timetable DataSet that has a one-row "TagDerKlasse" header table and two child
' tables, "Unterrichtseinheit" and "Changes". It moves lessons into the changes table or appends
' new change rows. Each child table is kept non-empty by a placeholder row whose "Stunde" is
' empty. InitMusterSTP stamps the class and date onto the header row, while vonUEnachChanges and
' newLineInSTP attach new rows to that header row, reload MusterSTP.xml from the application
' folder when the DataSet cannot be used, and end with AcceptChanges. getSplanABWGrund turns
' numeric absence codes into reason texts, and the two certificate import routines walk the rows
' of a SBF or XML source with a progress bar and a cancel check.
Imports sbfreader

Partial Public Class MasterForm
    Inherits System.Windows.Forms.Form

    'Fehlermeldung flags



#Region "Steuerungsfunktionen"
    ''' <summary>
    ''' Needs at least one row in TagDerKlasse, otherwise Rows(0) throws. Row 0 is overwritten with
    ''' the class ID, name and date before any cleanup happens, and the same DataSet is returned.
    ''' Because there is no As clause, the return type is Object.
    ''' </summary>
    Private Function InitMusterSTP(ByRef u_ds As DataSet, ByVal u_KlassenID As String, ByVal u_Klassenname As String, ByVal u_Datum As Date)
        u_ds.Tables("TagDerKlasse").Rows(0).Item("KlassenID") = u_KlassenID
        u_ds.Tables("TagDerKlasse").Rows(0).Item("KlassenName") = u_Klassenname
        ' The date is stored as text in the current culture's short date format, not as a Date
        ' value.
        u_ds.Tables("TagDerKlasse").Rows(0).Item("Datum") = u_Datum.ToShortDateString

        ' Row 0 was just given u_Klassenname, so it is removed only when the caller passed "" and
        ' a second header row exists. For example, with two rows and an empty name, row 0 is
        ' dropped and the former row 1 becomes the header.
        If (u_ds.Tables("TagDerKlasse").Rows.Count > 1) Then
            If (u_ds.Tables("TagDerKlasse").Rows(0).Item("KlassenName") = "") Then
                u_ds.Tables("TagDerKlasse").Rows.RemoveAt(0)
            End If
        End If
        ' AcceptChanges sets every row to Unchanged, so the edits above no longer show up as
        ' pending changes.
        u_ds.AcceptChanges()
        Return (u_ds)
    End Function


    ''' <summary>
    ''' Looks for the first lesson whose hour, teacher short name and course name all match, and
    ''' copies it into Changes. Any u_neu parameter, or u_UEGewicht, left as "" keeps the original
    ''' lesson's value. The original lesson is then removed from Unterrichtseinheit. If no lesson
    ''' matches, a row built only from the parameters and marked KursID "fehler" is offered instead.
    ''' </summary>
    Private Function vonUEnachChanges(ByRef u_ds As DataSet, ByVal u_relStunde As Integer, ByVal u_relLehrerKZ As String, ByVal u_relKursname As String, ByVal u_neuStatus As String, ByVal u_neuBemerkung As String, ByVal u_neuRaumName As String, ByVal u_neuLehrerName As String, ByVal u_neuLehrerID As String, ByVal u_neuKursName As String, ByVal u_neuKursID As String, ByVal u_neuStunde As String, ByVal u_UEGewicht As String) As DataSet
        ' Stays False unless a matching lesson was actually moved, and that decides whether the
        ' fallback row after the loop is built.
        Dim StundeInsert As Boolean = False
        Try
            'erstmal alle Stunden durchschauen
            For Each u_UErowOriginalSTP As DataRow In u_ds.Tables("Unterrichtseinheit").Rows
                ' Runs once per lesson. A conversion error in the comparison, such as the
                ' placeholder's "" Stunde compared with an Integer, is sent to the Catch below
                ' instead of ending the whole method.
                Try
                    'alle stunden, die zur intervfierenden Lehrkraft gehören
                    If (u_UErowOriginalSTP("Stunde") = u_relStunde) And (u_UErowOriginalSTP("LehrerName") = u_relLehrerKZ) And (u_UErowOriginalSTP("KursName") = u_relKursname) Then
                        Dim u_rowNeueUE As DataRow = u_ds.Tables("Changes").NewRow
                        'nur wenn es sich um originale Werte handelt und nicht um nachträgliche veränderungen muss nur ein Eintrag vorgenommen werden
                        If u_neuStunde = "" Then
                            u_rowNeueUE.Item("Stunde") = u_UErowOriginalSTP.Item("Stunde")
                        Else
                            u_rowNeueUE.Item("Stunde") = u_neuStunde
                        End If
                        If u_neuKursID = "" Then
                            u_rowNeueUE.Item("KursID") = u_UErowOriginalSTP.Item("KursID")
                        Else
                            u_rowNeueUE.Item("KursID") = u_neuKursID
                        End If
                        If u_neuKursName = "" Then
                            u_rowNeueUE.Item("KursName") = u_UErowOriginalSTP.Item("KursName")
                        Else
                            u_rowNeueUE.Item("KursName") = u_neuKursName
                        End If
                        If u_neuLehrerID = "" Then
                            u_rowNeueUE.Item("LehrerID") = u_UErowOriginalSTP.Item("LehrerID")
                        Else
                            u_rowNeueUE.Item("LehrerID") = u_neuLehrerID
                        End If
                        If u_neuLehrerName = "" Then
                            u_rowNeueUE.Item("LehrerName") = u_UErowOriginalSTP.Item("LehrerName")
                        Else
                            u_rowNeueUE.Item("LehrerName") = u_neuLehrerName
                        End If
                        If u_neuRaumName = "" Then
                            u_rowNeueUE.Item("RaumName") = u_UErowOriginalSTP.Item("RaumName")
                        Else
                            u_rowNeueUE.Item("RaumName") = u_neuRaumName
                        End If
                        If u_neuBemerkung = "" Then
                            u_rowNeueUE.Item("Bemerkung") = u_UErowOriginalSTP.Item("Bemerkung")
                        Else
                            u_rowNeueUE.Item("Bemerkung") = u_neuBemerkung
                        End If
                        ' Betreuung is set to "-" on every change row, whatever the lesson held.
                        u_rowNeueUE.Item("Betreuung") = "-"
                        If u_neuStatus = "" Then
                            u_rowNeueUE.Item("Status") = u_UErowOriginalSTP.Item("Status")
                        Else
                            u_rowNeueUE.Item("Status") = u_neuStatus
                        End If
                        If u_UEGewicht = "" Then
                            u_rowNeueUE.Item("UEGewichtung") = u_UErowOriginalSTP.Item("UEGewichtung")
                        Else
                            u_rowNeueUE.Item("UEGewichtung") = u_UEGewicht
                        End If
                        StundeInsert = True
                        ' The change row is attached to header row 0 before it is added.
                        u_rowNeueUE.SetParentRow(u_ds.Tables("TagDerKlasse").Rows(0))
                        u_ds.Tables("Changes").Rows.Add(u_rowNeueUE)

                        ' Removing the only lesson would leave the table empty. So a blank
                        ' placeholder row, with every field "", is added and attached first, and
                        ' only then is the original removed.
                        If u_ds.Tables("Unterrichtseinheit").Rows.Count > 1 Then
                            u_ds.Tables("Unterrichtseinheit").Rows.Remove(u_UErowOriginalSTP)
                        Else
                            Dim u_MusterRow As DataRow = u_ds.Tables("Unterrichtseinheit").NewRow
                            u_MusterRow.Item("Stunde") = ""
                            u_MusterRow.Item("KursID") = ""
                            u_MusterRow.Item("KursName") = ""
                            u_MusterRow.Item("LehrerID") = ""
                            u_MusterRow.Item("LehrerName") = ""
                            u_MusterRow.Item("RaumName") = ""
                            u_MusterRow.Item("Bemerkung") = ""
                            u_MusterRow.Item("Betreuung") = ""
                            u_MusterRow.Item("Status") = ""
                            u_MusterRow.Item("UEGewichtung") = ""

                            u_MusterRow.SetParentRow(u_ds.Tables("TagDerKlasse").Rows(0))
                            u_ds.Tables("Unterrichtseinheit").Rows.Add(u_MusterRow)
                            u_ds.Tables("Unterrichtseinheit").Rows.Remove(u_UErowOriginalSTP)
                        End If

                        ' Leaving right after the removal matters, because continuing a For Each
                        ' over a collection that has just changed would throw. It also limits the
                        ' move to a single lesson.
                        Exit For

                    End If
                Catch ex As Exception
                    'Wertet man die Exception als Fehler aus, dann wird die Kursänderung nicht berücksichtigt,
                    'wenn der Kurs bereits nach einer Änderung durch eine andere Kursänderung wieder geändert würde.
                    'Dies wird hier behandelt.
                    If (u_ds.Tables("Changes").Rows.Count = 1) And (u_ds.Tables("Changes").Rows(0).Item("Stunde") = "") Then
                        'Der platzhaltereintrag muss modifziert werden.
                        u_ds.Tables("Changes").Rows(0).Item("Stunde") = u_relStunde
                        ' When Changes holds only the placeholder, that row is filled in place
                        ' instead of appending a new one. KursID "fehler" marks rows built from
                        ' the request rather than from a lesson, and LehrerName takes the searched
                        ' short name, not u_neuLehrerName.
                        u_ds.Tables("Changes").Rows(0).Item("KursID") = "fehler"
                        u_ds.Tables("Changes").Rows(0).Item("KursName") = u_relKursname
                        u_ds.Tables("Changes").Rows(0).Item("LehrerID") = u_neuLehrerID
                        u_ds.Tables("Changes").Rows(0).Item("LehrerName") = u_relLehrerKZ
                        u_ds.Tables("Changes").Rows(0).Item("RaumName") = u_neuRaumName
                        u_ds.Tables("Changes").Rows(0).Item("Bemerkung") = u_neuBemerkung
                        u_ds.Tables("Changes").Rows(0).Item("Betreuung") = "-"
                        u_ds.Tables("Changes").Rows(0).Item("Status") = u_neuStatus
                        u_ds.Tables("Changes").Rows(0).Item("UEGewichtung") = u_UEGewicht
                    Else
                        'eine neue reihe muss angefügt werden.
                        Dim u_rowNeueUE As DataRow = u_ds.Tables("Changes").NewRow

                        u_rowNeueUE.Item("Stunde") = u_relStunde
                        u_rowNeueUE.Item("KursID") = "fehler"
                        u_rowNeueUE.Item("KursName") = u_relKursname
                        u_rowNeueUE.Item("LehrerID") = u_neuLehrerID
                        u_rowNeueUE.Item("LehrerName") = u_relLehrerKZ
                        u_rowNeueUE.Item("RaumName") = u_neuRaumName
                        u_rowNeueUE.Item("Bemerkung") = u_neuBemerkung
                        u_rowNeueUE.Item("Betreuung") = "-"
                        u_rowNeueUE.Item("Status") = u_neuStatus
                        u_rowNeueUE.Item("UEGewichtung") = u_UEGewicht

                        ' The candidate row is added only when verifyUE returns False for it
                        ' against the Changes table. A True result drops it.
                        If verifyUE(u_ds.Tables("Changes"), u_rowNeueUE) = False Then
                            u_rowNeueUE.SetParentRow(u_ds.Tables("TagDerKlasse").Rows(0))
                            u_ds.Tables("Changes").Rows.Add(u_rowNeueUE)
                        End If
                    End If
                End Try
            Next
            ' This is reached whenever no lesson was moved, including after the Catch above has
            ' already recorded the request. The same values are built once more, and verifyUE
            ' again decides whether this row is added.
            If StundeInsert = False Then
                Dim u_rowNeueUE As DataRow = u_ds.Tables("Changes").NewRow

                u_rowNeueUE.Item("Stunde") = u_relStunde
                u_rowNeueUE.Item("KursID") = "fehler"
                u_rowNeueUE.Item("KursName") = u_relKursname
                u_rowNeueUE.Item("LehrerID") = u_neuLehrerID
                u_rowNeueUE.Item("LehrerName") = u_relLehrerKZ
                u_rowNeueUE.Item("RaumName") = u_neuRaumName
                u_rowNeueUE.Item("Bemerkung") = u_neuBemerkung
                u_rowNeueUE.Item("Betreuung") = "-"
                u_rowNeueUE.Item("Status") = u_neuStatus
                u_rowNeueUE.Item("UEGewichtung") = u_UEGewicht

                If verifyUE(u_ds.Tables("Changes"), u_rowNeueUE) = False Then
                    u_rowNeueUE.SetParentRow(u_ds.Tables("TagDerKlasse").Rows(0))
                    u_ds.Tables("Changes").Rows.Add(u_rowNeueUE)
                End If
            End If


            ' Once a real row sits beside the placeholder, the placeholder is dropped. Only index
            ' 0 is checked, so a placeholder at another position stays.
            If u_ds.Tables("Unterrichtseinheit").Rows.Count > 1 Then
                If u_ds.Tables("Unterrichtseinheit").Rows(0).Item("Stunde") = "" Then
                    u_ds.Tables("Unterrichtseinheit").Rows.RemoveAt(0)
                End If
            End If
            ' The same placeholder cleanup is applied to Changes. For example, with rows ["" ,
            ' "4"], row 0 is removed and "4" remains.
            If u_ds.Tables("Changes").Rows.Count > 1 Then
                If u_ds.Tables("Changes").Rows(0).Item("Stunde") = "" Then
                    u_ds.Tables("Changes").Rows.RemoveAt(0)
                End If
            End If
            u_ds.AcceptChanges()

        Catch ex As Exception
            ' On any failure not caught per row, MusterSTP.xml is read into the same DataSet
            ' object, and the error is logged with the method name and the exception text after CR
            ' LF.
            u_ds.ReadXml(Application.StartupPath & "\MusterSTP.xml")
            FehlerProtokoll("class Basis sub vonUEnachChanges 5: default MusterSTP Initialisierung." & Chr(13) & Chr(10) & ex.Message)
        End Try

        Return (u_ds)
    End Function

    ''' <summary>command new function to convert Grund Abwesenheit von Splan 2010 in 4.0 (inverse to sBReader 1.0.26.3)</summary>
    ''' <param name="zahl">Abw_Grund Lehrer</param>
    ''' <returns>Formatierung an die Splan18 angepasst</returns>
    Private Function getSplanABWGrund(ByVal zahl As Integer) As String
        'Splan 4
        Select Case zahl
            ' Codes 1 to 7 map to fixed German reason texts.
            Case 1
                Return "Krankheit"
            Case 2
                Return "Fortbildung"
            Case 3
                Return "Urlaub / Freistellung"
            Case 4
                Return "Prüfungen"
            Case 5
                Return "sonst. Gründe"
            Case 6
                Return "familiäre Gründe"
            Case 7
                Return "Kur, Sanatorium"
                'weitere Zahl könnten beim nächsten Update hinzukommen
            Case Else
                ' Every other value, such as 0 or 9, is logged with the number and returns an
                ' error text instead of throwing, so callers always get a string.
                InfoProtokoll("Die in SPlan angegebene Ausfallbegründung der Lehrerabwesenheit ist ungültig !-> " & zahl)
                Return "Fehler :  Der in Splan angegebene Grund konnte nicht identifiziert werden"
        End Select
    End Function

#End Region

#Region "Splan Im- und Exportfunktionen"

    'Steuerung der Änderungserfassung in einer Liste
    Private Function newLineInSTP(ByRef u_ds As DataSet, ByRef InsertInTable As String, ByVal u_neuStatus As String, ByVal u_neuBemerkung As String, ByVal u_neuRaumName As String, ByVal u_neuLehrerName As String, ByVal u_neuLehrerID As String, ByVal u_neuKursName As String, ByVal u_neuKursID As String, ByVal u_neuStunde As String, ByVal u_NeuUEGewichtung As String) As DataSet
        'in MusterSTP einen Datensatz anfügen, das er nicht leer bleibt
        Dim u_newRow As DataRow
        ' Builds a new row for the table named InsertInTable. If that table does not exist,
        ' Tables(name) yields Nothing and NewRow throws. In that case u_ds is replaced by a new
        ' DataSet loaded from MusterSTP.xml, and because u_ds is ByRef the caller sees the
        ' replacement too.
        Try
            u_newRow = u_ds.Tables(InsertInTable).NewRow
        Catch ex As Exception
            u_ds = Nothing
            u_ds = New DataSet
            u_ds.ReadXml(Application.StartupPath & "\MusterSTP.xml")
            ' This second attempt is not guarded, so if the template also lacks the table, the
            ' exception reaches the caller.
            u_newRow = u_ds.Tables(InsertInTable).NewRow
        End Try
        u_newRow.Item("Stunde") = u_neuStunde
        u_newRow.Item("KursID") = u_neuKursID
        u_newRow.Item("KursName") = u_neuKursName
        u_newRow.Item("LehrerID") = u_neuLehrerID
        u_newRow.Item("LehrerName") = u_neuLehrerName
        u_newRow.Item("RaumName") = u_neuRaumName
        u_newRow.Item("Bemerkung") = u_neuBemerkung
        ' Betreuung is fixed to "-", the same as in vonUEnachChanges, and every other field is
        ' taken from the parameters exactly as given, with no fallback.
        u_newRow.Item("Betreuung") = "-"
        u_newRow.Item("Status") = u_neuStatus
        u_newRow.Item("UEGewichtung") = u_NeuUEGewichtung
        ' The row is added and attached to header row 0 only when verifyUE returns False. After a
        ' template reload, that is the template's header row.
        If verifyUE(u_ds.Tables(InsertInTable), u_newRow) = False Then
            u_newRow.SetParentRow(u_ds.Tables("TagDerKlasse").Rows(0))
            u_ds.Tables(InsertInTable).Rows.Add(u_newRow)
        End If
        ' The placeholder cleanup runs on both child tables, whichever table received the row.
        If u_ds.Tables("Unterrichtseinheit").Rows.Count > 1 Then
            If u_ds.Tables("Unterrichtseinheit").Rows(0).Item("Stunde") = "" Then
                u_ds.Tables("Unterrichtseinheit").Rows.RemoveAt(0)
            End If
        End If

        If u_ds.Tables("Changes").Rows.Count > 1 Then
            If u_ds.Tables("Changes").Rows(0).Item("Stunde") = "" Then
                u_ds.Tables("Changes").Rows.RemoveAt(0)
            End If
        End If

        ' Commits all row states so the returned DataSet carries no pending changes.
        u_ds.AcceptChanges()

        Return (u_ds)

    End Function

    ''' <summary>
    ''' Calls activateForm(False) first, then runs three sections. Each has its own Try whose Catch
    ''' shows a section-specific message only when m_ErrMessage is True.
    ''' </summary>
    Private Sub btnZeugnisdaten_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnZeugnisdaten.Click
        activateForm(False)
        'zeugnisjahrgänge
        Try
        Catch ex As Exception
            ' The message names the grade-year section and adds the exception text after CR LF.
            If m_ErrMessage Then
                MessageBox.Show("Fehler beim Export der Zeugnisjahrgänge." & Chr(13) & Chr(10) & ex.Message)
            End If
        End Try

        'zeugnisnoten
        Try
        Catch ex As Exception
            ' The message names the grades section.
            If m_ErrMessage Then
                MessageBox.Show("Fehler beim Export der Zeugnisnoten." & Chr(13) & Chr(10) & ex.Message)
            End If
        End Try

        'zeugnisarten
        Try
        Catch ex As Exception
            ' The message names the certificate-types section.
            If m_ErrMessage Then
                MessageBox.Show("Fehler beim Export der Zeugnisarten." & Chr(13) & Chr(10) & ex.Message)
            End If
        End Try
        'vorerst entfernt 
    End Sub


    ''' <summary>
    ''' Reads ZEUGNIS.SBF from the "\d\" folder under m_Steuerung.GetMerkerSplan through popIT. It
    ''' then reads four fields per row into locals, substituting "" or 0 for missing or null values.
    ''' </summary>
    Private Sub ImportZeugnisJahrgang()
        Dim IDJahr As Integer
        Dim Jahrgang As String
        Dim ZeugnisNummer As String
        Dim ZeugnisText As String
        Dim count As Integer
        Try

            ' count starts at 1 and rises by one per processed row, so after n rows it holds n +
            ' 1.
            count = 1
            If System.IO.File.Exists(m_Steuerung.GetMerkerSplan & "\d\" & "ZEUGNIS.SBF") Then
                Dim ds As New DataSet

                ' A DataTable can belong to only one DataSet, so a copy is added. This keeps the
                ' table returned by popIT from being claimed by this new DataSet.
                ds.Tables.Add(popIT("ZEUGNIS.SBF").Copy)

                If ds.Tables.Count <> 1 Then
                    If m_ErrMessage Then
                        FehlerProtokoll("Es sind keine Zeugnisjahrgänge für den Export vorhanden.")
                    End If
                    Exit Sub
                End If
                lbxInfo.Items.Add("*****Der Export der Zeugnisjahrgänge wurde gestartet*****")
                InfoProtokoll("*****************************************************Der Export der Zeugnisjahrgänge von Splan in die Aptura Datenbank wurde gestartet**************************************************+*")


                ' Selecting the last entry scrolls the list box to the newest message.
                lbxInfo.SetSelected(lbxInfo.Items.Count - 1, True)


                Try
                    ' Maximum is set to rows minus one. With zero rows the value is -1, which the
                    ' progress bar rejects, so the Catch sets 10 instead. With 5 rows, Maximum is
                    ' 4, and the fifth step leaves the bar at 4.
                    ToolStripProgressBar1.Maximum = ds.Tables(0).Rows.Count - 1
                Catch ex As Exception
                    ToolStripProgressBar1.Maximum = 10
                End Try
                ToolStripProgressBar1.Step = 1
                ToolStripProgressBar1.Value = 0

                For Each dr As DataRow In ds.Tables(0).Rows
                    ToolStripProgressBar1.PerformStep()
                    ' DoEvents lets the form repaint and process input between rows. Cancelling is
                    ' recognised only when btnAbbrechen's caption is exactly "abbrechen....",
                    ' checked before each row is read.
                    Application.DoEvents()
                    If btnAbbrechen.Text = "abbrechen...." Then
                        lbxInfo.Items.Add("*****Zeugnisjahrgänge abgebrochen*****")
                        InfoProtokoll("*****************************************************Der Export der Zeugnisjahrgänge von Splan in die Aptura Datenbank wurde abgebrochen**************************************************+*")
                        lbxInfo.SetSelected(lbxInfo.Items.Count - 1, True)
                        Exit Sub
                    End If
                    Try
                        ' Each column is read in its own Try. A DBNull value or a missing column
                        ' gives "" (or 0 for the half-year number), so one bad field does not stop
                        ' the loop.
                        If IsDBNull(dr.Item("ZeugnisNummer")) Then
                            ZeugnisNummer = ""
                        Else
                            ZeugnisNummer = (dr.Item("ZeugnisNummer"))
                        End If
                    Catch ex As Exception
                        ZeugnisNummer = ""
                    End Try
                    Try
                        If IsDBNull(dr.Item("ZeugnisText")) Then
                            ZeugnisText = ""
                        Else
                            ZeugnisText = (dr.Item("ZeugnisText"))
                        End If
                    Catch ex As Exception
                        ZeugnisText = ""
                    End Try
                    Try
                        If IsDBNull(dr.Item("ErstesZweitesHJ")) Then
                            IDJahr = 0
                        Else
                            ' ErstesZweitesHJ is converted implicitly to Integer. Non-numeric text
                            ' throws, and the Catch falls back to 0.
                            IDJahr = (dr.Item("ErstesZweitesHJ"))
                        End If
                    Catch ex As Exception
                        IDJahr = 0
                    End Try
                    Try
                        If IsDBNull(dr.Item("Jahrgang")) Then
                            Jahrgang = ""
                        Else
                            Jahrgang = (dr.Item("Jahrgang"))
                        End If
                    Catch ex As Exception
                        Jahrgang = ""
                    End Try

                    count = count + 1

                Next
            Else
                ' Reached when ZEUGNIS.SBF does not exist, and shown only when m_ErrMessage is
                ' set.
                If m_ErrMessage Then
                    MessageBox.Show("Es wurden keine Export-Dateien für Zeugnisjahrgänge gefunden.")
                End If
            End If
        Catch ex As Exception
            ' Any other failure in the routine ends up here with the same "no export files"
            ' wording.
            If m_ErrMessage Then
                MessageBox.Show("Es wurden keine Export-Dateien(Zeugnisjahrgänge) gefunden.")
            End If
        End Try


    End Sub


    ''' <summary>
    ''' Loads ZNOTEN.xml from the "Import\" folder under GetRoot() and turns each row into an INSERT
    ''' statement for APT_WL_NOTEN, using the same per-column fallback pattern as
    ''' ImportZeugnisJahrgang.
    ''' </summary>
    Private Sub ImportZeugnisnoten()
        'notekurz(bezeichnungkurz),kurzform(bezeichnungkurzform),notelang(bezeichnunlange),note
        Dim Kurzform As String
        Dim NoteLang As String
        Dim Wertigkeit As String
        Dim Notekurz As String
        Dim count As Integer

        Try


            count = 1
            If System.IO.File.Exists(GetRoot() & "Import\" & "ZNOTEN.xml") Then
                Dim ds As New DataSet
                ' ReadXml infers the schema from the file, and nested elements can produce more
                ' than one table. The check below accepts only exactly one.
                ds.ReadXml(GetRoot() & "Import\" & "ZNOTEN.xml")

                If ds.Tables.Count <> 1 Then
                    ' Unlike the grade-year routine, these messages appear whatever the value of
                    ' m_ErrMessage.
                    MessageBox.Show("Es sind keine Zeugnisnoten für den Export vorhanden.")
                    Exit Sub
                End If
                lbxInfo.Items.Add("*****Der Export der Zeugnisdaten wurde gestartet*****")
                InfoProtokoll("*****************************************************Der Export der Zeugnisdaten von Splan in die Aptura Datenbank wurde gestartet**************************************************+*")


                lbxInfo.SetSelected(lbxInfo.Items.Count - 1, True)


                Try
                    ToolStripProgressBar1.Maximum = ds.Tables(0).Rows.Count - 1
                Catch ex As Exception
                    ToolStripProgressBar1.Maximum = 10
                End Try
                ToolStripProgressBar1.Step = 1
                ToolStripProgressBar1.Value = 0


                For Each dr As DataRow In ds.Tables(0).Rows
                    ToolStripProgressBar1.PerformStep()
                    Application.DoEvents()
                    ' This uses the same caption-based cancel check as the grade-year import, with
                    ' its own log text.
                    If btnAbbrechen.Text = "abbrechen...." Then
                        lbxInfo.Items.Add("*****Zeugnisdatenimportvorgang abgebrochen*****")
                        InfoProtokoll("*****************************************************Der Export der Zeugnisdaten von Splan in die Aptura Datenbank wurde abgebrochen**************************************************+*")
                        lbxInfo.SetSelected(lbxInfo.Items.Count - 1, True)
                        Exit Sub
                    End If
                    Try
                        ' DBNull or a missing column yields "". The field names come from the XML
                        ' element names, so the case of the spelling must match the file.
                        If IsDBNull(dr.Item("Notekurz")) Then
                            Notekurz = ""
                        Else
                            Notekurz = dr.Item("Notekurz")
                        End If
                    Catch ex As Exception
                        Notekurz = ""
                    End Try
                    Try
                        If IsDBNull(dr.Item("NoteLang")) Then
                            NoteLang = ""
                        Else
                            NoteLang = (dr.Item("NoteLang"))
                        End If
                    Catch ex As Exception
                        NoteLang = ""
                    End Try
                    Try
                        If IsDBNull(dr.Item("Wertigkeit")) Then
                            Wertigkeit = ""
                        Else
                            Wertigkeit = (dr.Item("Wertigkeit"))
                        End If
                    Catch ex As Exception
                        Wertigkeit = ""
                    End Try
                    Try
                        If IsDBNull(dr.Item("Kurzform")) Then
                            Kurzform = ""
                        Else
                            Kurzform = (dr.Item("Kurzform"))
                        End If
                    Catch ex As Exception
                        Kurzform = ""
                    End Try
                    ' Notekurz goes to ZLN_BEZEICHNUNG_KURZ, Kurzform to ZLN_BEZEICHNUNG_KURZFORM,
                    ' NoteLang to ZLN_BEZEICHNUNG_LANG and Wertigkeit to ZLN_WERT. Every value,
                    ' the numeric weight included, is quoted as text, for example VALUES
                    ' ('1','sg','sehr gut','1').
                    Dim sql As String = "INSERT INTO APT_WL_NOTEN (ZLN_BEZEICHNUNG_KURZ, ZLN_BEZEICHNUNG_KURZFORM, ZLN_BEZEICHNUNG_LANG, ZLN_WERT) VALUES ('" & Notekurz & "','" & Kurzform & "','" & NoteLang & "','" & Wertigkeit & "')"

                    ' count tracks processed rows the same way as in ImportZeugnisJahrgang.
                    count = count + 1
                Next

            Else
                ' Shown when ZNOTEN.xml does not exist under the import folder.
                MessageBox.Show("Es wurden keine Export-Dateien gefunden.")
            End If
        Catch ex As Exception
            ' Any exception in the routine, whatever its cause, is reported as missing WL_NOTEN
            ' export files.
            MessageBox.Show("Es wurden keine Export-Dateien(WL_NOTEN) gefunden.")
        End Try


    End Sub
#End Region


End Class
