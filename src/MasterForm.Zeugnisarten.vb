Imports System
Imports System.IO
Imports System.Data
Imports System.Drawing.Text
Imports System.Windows.Forms
Imports System.Data.DataTable
Imports System.Data.SqlClient
Imports System.Xml
Imports VB = Microsoft.VisualBasic

Partial Public Class MasterForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads the certificate types from Import\ZEUGART.xml under GetRoot() and builds, for each
    ''' row, an INSERT text that pairs ZeugText with ZA_BEZEICHNUNG and ZeugArt with ZA_KUERZEL.
    ''' </summary>
    Private Sub ImportZeugnisArt()

        Try
            Dim i As Integer
            i = 1
            Dim Zeugnis_Kopf_Sql As String
            Dim ZEUGART As String
            Dim ZEUTEXT As String

            ' A missing XML file is only logged to the error log; the user sees no message box in
            ' that case.
            If System.IO.File.Exists(GetRoot() & "Import\ZEUGART.xml") = True Then

                Dim dsobj As New DataSet

                dsobj.ReadXml(GetRoot() & "Import\ZEUGART.xml")

                ' ReadXml builds one table per repeated element, so the import goes ahead only
                ' when the file yields exactly one table.
                If dsobj.Tables.Count <> 1 Then
                    MessageBox.Show("Es sind keine Daten für den Export vorhanden.")
                    Exit Sub
                Else

                    lbxInfo.Items.Add("*****Der Export der Zeugnisdaten(ZEUGART) wurde gestartet*****")
                    InfoProtokoll("*****************************************************Der Export der Zeugnisdaten von Splan in die Aptura Datenbank wurde gestartet**************************************************+*")
                    lbxInfo.SetSelected(lbxInfo.Items.Count - 1, True)

                    Try
                        ' Setting a progress bar's Maximum below zero throws, so an empty table (0
                        ' rows gives -1) falls back to a maximum of 10.
                        ToolStripProgressBar1.Maximum = dsobj.Tables(0).Rows.Count - 1
                    Catch ex As Exception
                        ToolStripProgressBar1.Maximum = 10
                    End Try
                    ToolStripProgressBar1.Step = 1
                    ToolStripProgressBar1.Value = 0

                    For Each row As System.Data.DataRow In dsobj.Tables(0).Rows

                        ' The step comes before the row is read, and DoEvents lets pending UI
                        ' events, such as a click on the cancel button, run before the caption
                        ' check below.
                        ToolStripProgressBar1.PerformStep()
                        Application.DoEvents()

                        ' Cancelling is detected from the button caption. The sub returns at once,
                        ' so rows after this one are skipped.
                        If btnAbbrechen.Text = "abbrechen...." Then
                            lbxInfo.Items.Add("*****Zeugnisdatenimportvorgang abgebrochen*****")
                            InfoProtokoll("*****************************************************Der Export der Zeugnisdaten von Splan in die Aptura Datenbank wurde abgebrochen**************************************************+*")
                            lbxInfo.SetSelected(lbxInfo.Items.Count - 1, True)
                            Exit Sub
                        End If


                        ' A DBNull value, a missing column or a failed conversion all give an
                        ' empty string, so a bad row still yields a statement.
                        Try
                            If IsDBNull(row("ZeugArt")) Then
                                ZEUGART = ""
                            Else
                                ZEUGART = row("ZeugArt")
                            End If
                        Catch ex As Exception
                            ZEUGART = ""
                        End Try

                        Try
                            If IsDBNull(row("ZeugText")) Then
                                ZEUTEXT = ""
                            Else
                                ZEUTEXT = row("ZeugText")
                            End If
                        Catch ex As Exception
                            ZEUTEXT = ""
                        End Try

                        '=============================================================================
                        'ZEUGNIS_KOPF SQL Insert
                        Zeugnis_Kopf_Sql = "INSERT INTO APT_ZEUGNIS_ART(ZA_BEZEICHNUNG, ZA_KUERZEL)" & _
                        "VALUES ('" & ZEUTEXT & "','" & ZEUGART & "' )"

                        '=============================================================================
                        i = i + 1

                    Next
                End If
            Else
                FehlerProtokoll("ImportZeugnisArt:Es wurden keine Export-Dateien gefunden.")
            End If

        Catch ex As Exception
            ' Any error not caught per field ends the whole import, and only the message, prefixed
            ' with the method name, reaches the error log.
            FehlerProtokoll("ImportZeugnisArt:" & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Writes one "~"-separated line per certificate row to a text file under GetRoot(), and
    ''' creates and inserts a certificate header for each row along the way.
    ''' </summary>
    Private Sub ImportZDruckZeuDruck(ByVal tabellennamezeugnis As String)
        Dim myStreamWriter As System.IO.StreamWriter = Nothing
        Try
            Dim datei As String
            ' The comparison ignores case, so "szeunot.sbf" also goes to Zeugnisse.txt; any other
            ' table name goes to the archive file.
            If tabellennamezeugnis.ToUpper = "SZEUNOT.SBF" Then
                datei = "Zeugnisse.txt"
            Else
                datei = "Zeugnisse_Archiv.txt"
            End If

            ' CreateText overwrites an existing file, so the previous export is replaced even when
            ' the source files turn out to be missing below.
            myStreamWriter = System.IO.File.CreateText(GetRoot() & datei)

            ' The writer gets this output before any row line is written.
            WriteDefZeugnisse(myStreamWriter)

            ' Either source file is enough to continue, whichever table name was passed in.
            If System.IO.File.Exists(m_Steuerung.GetMerkerSplan & "\d\SZEUARCH.SBF") Or System.IO.File.Exists(m_Steuerung.GetMerkerSplan & "\d\SZEUNOT.SBF") Then


                Dim dsobj As New DataSet
                lbxInfo.Items.Add("*****SZEUNOT wird eingelesen...*****")
                lbxInfo.SetSelected(lbxInfo.Items.Count - 1, True)
                ' A DataTable can belong to only one DataSet, so a copy of the table is added
                ' instead of the table itself.
                dsobj.Tables.Add(popIT(tabellennamezeugnis).Copy)


                If dsobj.Tables.Count <> 1 Then
                    MessageBox.Show("Es sind keine Daten für den dsSZEUNOT-Export vorhanden.")
                    Exit Sub
                Else
                    lbxInfo.Items.Add("*****Der Export der Zeugnisdaten(ZDRUCK-ZEUDRUCK-ZEUNOT) wurde gestartet*****")
                    InfoProtokoll("*****************************************************Der Export der Zeugnisdaten von Splan in die Aptura Datenbank wurde gestartet**************************************************+*")
                    lbxInfo.SetSelected(lbxInfo.Items.Count - 1, True)
                    activateForm(False)
                    Dim i As Integer
                    i = 1

                    Try
                        ' As in ImportZeugnisArt, an empty table gives -1, which throws, and the
                        ' maximum becomes 10.
                        ToolStripProgressBar1.Maximum = dsobj.Tables(0).Rows.Count - 1
                    Catch ex As Exception
                        ToolStripProgressBar1.Maximum = 10
                    End Try
                    ToolStripProgressBar1.Step = 1
                    ToolStripProgressBar1.Value = 0

                    Dim ZEUGNIS_STEXT As String
                    Dim ZEUGNIS_LTEXT As String
                    Dim JAHRGANG_ID As Integer
                    Dim zeugnis_kopf As APT_ZEUGNIS_KOPF
                    Dim MYZEUG As String = ""
                    Dim SCHUELER_ID As String = ""
                    Dim Sql As String
                    Dim ZEUGART As String
                    Dim selStr As String

                    ' Each row's line holds, in this order: certificate type, print number,
                    ' certificate text, student ID, then the fields written by createZeugnisNoten,
                    ' which also ends the line.
                    For Each row As System.Data.DataRow In dsobj.Tables(0).Rows

                        Try

                            ' The ID is reset for every row so a missing ID is written as "0"
                            ' rather than the previous student's value.
                            SCHUELER_ID = 0


                            Try
                                If IsDBNull(row("ZeugnisArt")) Then
                                    ZEUGART = ""
                                Else
                                    ZEUGART = row("ZeugnisArt")
                                End If
                            Catch ex As Exception
                                ZEUGART = ""
                            End Try

                            myStreamWriter.Write(ZEUGART + "~")

                            '=============================================================================
                            Try
                                If IsDBNull(row("ZDRUCKNR")) Then
                                    ZEUGNIS_STEXT = ""
                                Else
                                    ZEUGNIS_STEXT = row("ZDRUCKNR")
                                End If
                            Catch ex As Exception
                                ZEUGNIS_STEXT = ""
                            End Try

                            myStreamWriter.Write(ZEUGNIS_STEXT + "~")

                            '=============================================================================
                            Try
                                If IsDBNull(row("ZeugnisText")) Then
                                    ZEUGNIS_LTEXT = ""
                                Else
                                    ZEUGNIS_LTEXT = row("ZeugnisText")
                                End If
                            Catch ex As Exception
                                ZEUGNIS_LTEXT = ""
                            End Try

                            myStreamWriter.Write(ZEUGNIS_LTEXT + "~")

                            '=============================================================================

                            Try
                                ' The raw SchuelerID value is used as the student ID; when it is
                                ' DBNull or cannot be read, the "0" set above stays.
                                If IsDBNull(row("SchuelerID")) Then
                                    SCHUELER_ID = 0
                                Else
                                    MYZEUG = row("SchuelerID")

                                    selStr = "SELECT SCH_SCHUELER_SVSW_ID, SCH_SCHUELER_ID FROM  SCHUELER WHERE (SCH_SCHUELER_SVSW_ID = '" & MYZEUG & "')"

                                    SCHUELER_ID = MYZEUG
                                End If

                            Catch ex As Exception

                            End Try

                            myStreamWriter.Write(SCHUELER_ID + "~")

                            '=============================================================================

                            Sql = "SELECT     ZEU_KUERZEL, ZEU_ZEUGNIS_ID FROM         APT_ZEUGNIS WHERE     (ZEU_KUERZEL = '" & ZEUGNIS_STEXT & "')"
                            Dim zeugnistype As String
                            zeugnistype = ZEUGNIS_STEXT

                            ' createJahrgang_ID returns 0 for any input, so every header gets year
                            ' group 0. A missing Jahrgang column throws here and sends the row to
                            ' the handler below.
                            JAHRGANG_ID = createJahrgang_ID(row("Jahrgang"))
                            ' The print number doubles as the certificate ID of the header, and
                            ' createZeugnis_Kopf inserts the header into the database before it
                            ' returns.
                            zeugnis_kopf = createZeugnis_Kopf(row, zeugnistype, JAHRGANG_ID, SCHUELER_ID)
                            ' Must come after the four header fields, since it appends the subject
                            ' fields to the same line and writes the line end.
                            createZeugnisNoten(row, zeugnis_kopf, myStreamWriter)

                            lbxInfo.Items.Add("*****Noten für Zeugnis erfasst für :" & zeugnis_kopf.ZEK_ZEUGNIS_KOPF_ID & "*****" & zeugnis_kopf.ZEK_SCH_SCHUELER_ID)
                            lbxInfo.SetSelected(lbxInfo.Items.Count - 1, True)

                            ' Clearing at 1000 entries keeps the list box from growing without
                            ' bound over a long import.
                            If lbxInfo.Items.Count > 1000 Then lbxInfo.Items.Clear()
                            ToolStripProgressBar1.PerformStep()
                            Application.DoEvents()

                            ' Checked only after the row's line has been finished, so a cancelled
                            ' export ends on a whole line. The writer is closed here because Exit
                            ' Sub skips the Close further down.
                            If btnAbbrechen.Text = "abbrechen...." Then
                                lbxInfo.Items.Add("*****Zeugnisdatenimportvorgang abgebrochen*****")
                                InfoProtokoll("*****************************************************Der Export der Zeugnisdaten von Splan in die Aptura Datenbank wurde abgebrochen**************************************************+*")
                                lbxInfo.SetSelected(lbxInfo.Items.Count - 1, True)
                                myStreamWriter.Close()
                                Exit Sub
                            End If


                        Catch ex As Exception

                            lbxInfo.Items.Add("ImportZDruckZeuDruck Fehler 1")
                            InfoProtokoll("ImportZDruckZeuDruck Fehler 1")

                            ' Fields already written for this row stay in front of the marker, so
                            ' the marker ends that same partial line.
                            myStreamWriter.WriteLine("unvollständiger Datensatz")

                        End Try
                        i = i + 1
                    Next


                End If
            Else
                FehlerProtokoll("Relevante Dateien für den Zeugnisimport wurden nicht gefunden.")
            End If
            ' Closing flushes the buffered lines to the file; output is only complete on disk
            ' after this.
            myStreamWriter.Close()

        Catch ex As Exception
            ' The writer may still be Nothing if CreateText itself failed.
            If Not myStreamWriter Is Nothing Then myStreamWriter.Close()
            lbxInfo.Items.Add("Kein Zeugnisimport möglich")
            InfoProtokoll("Kein Zeugnisimport möglich")
        End Try
        ' Runs after both the normal and the error path, but not after a cancel. It fills the bar
        ' to its maximum whatever the number of rows processed.
        lbxInfo.SetSelected(lbxInfo.Items.Count - 1, True)
        ToolStripProgressBar1.Value = ToolStripProgressBar1.Maximum
    End Sub

End Class
