' Exports room records from the S-Plan file RAUM.SBF into a tilde-separated text file named
' Raum.txt in the folder returned by GetRoot(). First it checks that the source file exists under
' m_Steuerung.GetMerkerSplan() and creates the output writer. WriteDefRaum writes to the file
' first, and then each row of the table returned by popIT("RAUM.SBF") becomes one line of 18
' fields. While it runs, it steps the ToolStripProgressBar and logs to lbxInfo, and it checks
' between rows whether the caption of btnAbbrechen signals a cancel. The form-level flag
' m_ErrMessage limits the missing-source warning to a single message box, and the export reads
' m_DS_Referenzlisten for a Schulstelle id.
Option Explicit On

Imports System.Data.OleDb
Imports System.Windows.Forms

Imports System.IO

Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Security.Cryptography

Partial Public Class MasterForm
    Inherits System.Windows.Forms.Form

#Region "Raum"
    ''' <summary>
    ''' Exits in one of four ways: normal completion, a cancel between rows, a missing source file,
    ''' or an exception caught by the outer handler. Only normal completion reaches the success log
    ''' line.
    ''' </summary>
    Private Sub btnIMPRaum_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles btnIMPRaum.Click

        ' Declared outside the Try and left as Nothing until CreateText succeeds, so the outer
        ' Catch can tell whether a file is open before closing it.
        Dim fs As StreamWriter = Nothing
        Try
            ' Runs before the source-file check, so it is also called on the path where no export
            ' happens and the method returns early.
            activateForm(False)

            Dim sRoot As String = GetRoot()

            Dim z As Integer = 1

            ' Precondition: RAUM.SBF must exist in the "d" folder under GetMerkerSplan().
            ' Otherwise nothing is written.
            If File.Exists(m_Steuerung.GetMerkerSplan() & "\d\RAUM.SBF") Then

                Me.Cursor = Cursors.WaitCursor


                ' File.CreateText overwrites any existing Raum.txt. GetRoot() is concatenated with
                ' no separator, so it must already end with a backslash for the file to land
                ' inside that folder.
                fs = File.CreateText(GetRoot() & "Raum.txt")

                ' Whatever WriteDefRaum writes comes before the first data row. That output stays
                ' in the file even when the table turns out to have no rows.
                WriteDefRaum(fs)


                Dim orgDS_RAUM As New DataSet
                ' A copy is added because a DataTable can belong to only one DataSet. Adding the
                ' table that popIT returned directly would throw if that table is already owned by
                ' another DataSet.
                orgDS_RAUM.Tables.Add(popIT("RAUM.SBF").Copy)

                If (orgDS_RAUM.Tables.Count > 0) Then


                    If (orgDS_RAUM.Tables(0).Rows.Count > 0) Then

                        lbxInfo.Items.Add("*****Der Export der Räume wurde gestartet*****")
                        Me.lbxInfo.SetSelected(Me.lbxInfo.Items.Count - 1, True)


                        'ProgressBar auf max. Anzahl DS gesetzt nach anzahl ds
                        'einen wert auf den count der tabelle setzen

                        Try
                            ' Each row steps the bar once before it is processed, so Maximum is
                            ' Rows.Count - 1. For example, with 5 rows Maximum is 4, and the value
                            ' reaches 4 after the fourth step. The fifth step is clamped at
                            ' Maximum, and a single row gives Maximum 0.
                            Me.ToolStripProgressBar1.Maximum = orgDS_RAUM.Tables(0).Rows.Count - 1
                        Catch ex As Exception
                            Me.ToolStripProgressBar1.Maximum = 10
                        End Try
                        Me.ToolStripProgressBar1.Step = 1
                        Me.ToolStripProgressBar1.Value = 0


                        ' Application.DoEvents lets a click on btnAbbrechen be processed between
                        ' rows. That click is only seen through the button's text, which must be
                        ' exactly "abbrechen....".
                        For Each drr As DataRow In orgDS_RAUM.Tables(0).Rows
                            'bei jedem durchlauf der foreach schleife wir die ProgressBar um 1 erhöt

                            System.Windows.Forms.Application.DoEvents()
                            'die ProgressBar soll auf dem ersten wert bleiben bei abbrechen
                            If Me.btnAbbrechen.Text = "abbrechen...." Then
                                ' On cancel the rows already written stay in Raum.txt, and the
                                ' file is closed here because Exit Sub skips the close further
                                ' down. The success message is not logged.
                                Me.ToolStripProgressBar1.Value = 0
                                lbxInfo.Items.Add("*****Der Export der Räume wurde abgebrochen*****")
                                Me.lbxInfo.SetSelected(Me.lbxInfo.Items.Count - 1, True)
                                fs.Close()
                                Exit Sub
                            End If

                            'progressbar auf nächsten wert hoch zählen
                            Me.ToolStripProgressBar1.PerformStep()


                            ' Per-row guard: any exception that the field-level handlers do not
                            ' catch is swallowed, for example a missing RaumText column at the
                            ' final log line. Whatever was already written for that row stays in
                            ' the file, and the loop goes on to the next row.
                            Try

                                Dim RaumText As String
                                Dim QM As String
                                Dim RaumArt As String
                                Dim AbtNr As String
                                Dim LehrerKZ As String
                                Dim GebaudeTeil As String
                                Dim UnterrichtJN As String
                                Dim Telefon As String
                                Dim TelefonJN As String
                                Dim ComputerRaumJN As String
                                Dim InternetJN As String
                                Dim BeamerJN As String
                                Dim RaumNr As String
                                Dim SchluesselNr As String
                                Dim MaxSchulZahl As String
                                Dim SchluesselNrEV As String
                                Dim SchluesselNrSch As String
                                Dim Bemerkung As String
                                Dim HauptSchArt As String

                                Dim iAnz As Integer = 0

                                ' Every field uses the same pattern. If the value is DBNull, an
                                ' empty value is written. If drr.Item throws, for example because
                                ' the column is missing, the catch still writes a bare "~". Either
                                ' way every line keeps the same number of separators.
                                Try
                                    If IsDBNull(drr.Item("RaumText")) Then
                                        RaumText = ""
                                    Else
                                        ' Text fields pass through RemoveLineBreaks before they
                                        ' are written. The one-record-per-line layout relies on
                                        ' values containing no line breaks and no "~".
                                        RaumText = RemoveLineBreaks(drr.Item("RaumText"))
                                    End If
                                    fs.Write(RaumText & "~")
                                    Me.lbxInfo.SetSelected(Me.lbxInfo.Items.Count - 1, True)

                                Catch ex As System.Exception
                                    RaumText = ""
                                    fs.Write("~")
                                End Try
                                ' Logged once RaumText has been handled, whether or not later
                                ' fields of this row fail.
                                lbxInfo.Items.Add("Raum " & RaumText & " wurde hinzugefügt !")
                                Me.lbxInfo.SetSelected(Me.lbxInfo.Items.Count - 1, True)

                                Try
                                    If IsDBNull(drr.Item("QM")) Then
                                        QM = ""
                                    Else
                                        QM = RemoveLineBreaks(drr.Item("QM"))
                                    End If
                                    fs.Write(QM & "~")

                                Catch ex As System.Exception
                                    QM = ""
                                    fs.Write("~")
                                End Try
                                Try
                                    If IsDBNull(drr.Item("RaumArt")) Then
                                        RaumArt = ""
                                    Else
                                        RaumArt = RemoveLineBreaks(drr.Item("RaumArt"))
                                    End If


                                    fs.Write(RaumArt & "~")

                                Catch ex As System.Exception
                                    RaumArt = ""
                                    fs.Write("~")
                                End Try

                                Try
                                    If IsDBNull(drr.Item("AbtNr")) Then
                                        AbtNr = ""
                                    Else
                                        AbtNr = RemoveLineBreaks(drr.Item("AbtNr"))
                                    End If
                                    fs.Write(AbtNr & "~")

                                Catch ex As System.Exception
                                    AbtNr = ""
                                    fs.Write("~")
                                End Try

                                Try
                                    If IsDBNull(drr.Item("LehrerKZ")) Then
                                        LehrerKZ = ""
                                    Else
                                        LehrerKZ = RemoveLineBreaks(drr.Item("LehrerKZ"))
                                    End If
                                    fs.Write(LehrerKZ & "~")

                                Catch ex As System.Exception
                                    LehrerKZ = ""
                                    fs.Write("~")
                                End Try

                                Try
                                    If IsDBNull(drr.Item("GebaudeTeil")) Then
                                        GebaudeTeil = ""
                                    Else
                                        GebaudeTeil = RemoveLineBreaks(drr.Item("GebaudeTeil"))
                                    End If
                                    fs.Write(GebaudeTeil & "~")

                                Catch ex As System.Exception
                                    GebaudeTeil = ""
                                    fs.Write("~")
                                End Try

                                ' Flag mapping: only the exact value "J" becomes "1". DBNull and
                                ' every other value become "0". With the default binary comparison
                                ' "j" also gives "0". The Catch branch writes an empty field
                                ' instead of "0", so a missing column and a DBNull value produce
                                ' different output.
                                Try
                                    If IsDBNull(drr.Item("UnterrichtJN")) Then
                                        UnterrichtJN = "0"
                                    Else
                                        ' Assigning the Object to a String converts it implicitly.
                                        ' A non-text value such as a Boolean turns into its string
                                        ' form, which is never "J" and therefore maps to "0".
                                        UnterrichtJN = drr.Item("UnterrichtJN")
                                        If UnterrichtJN = "J" Then
                                            UnterrichtJN = "1"
                                        Else
                                            UnterrichtJN = "0"
                                        End If
                                    End If
                                    fs.Write(UnterrichtJN & "~")

                                Catch ex As System.Exception
                                    UnterrichtJN = "0"
                                    fs.Write("~")
                                End Try

                                Try

                                    Telefon = "0"

                                    If IsDBNull(drr.Item("Telefon")) Then
                                        Telefon = ""
                                        TelefonJN = "0"
                                    Else
                                        ' Telefon is written as read, without going through RemoveLineBreaks,
                                        ' unlike the other text fields.
                                        Telefon = drr.Item("Telefon")
                                        TelefonJN = "1"
                                    End If

                                    ' Telefon is written as the field's text, while TelefonJN only
                                    ' records whether a value was present.
                                    fs.Write(Telefon & "~")
                                Catch ex As System.Exception
                                    Telefon = ""
                                    TelefonJN = "0"
                                    fs.Write("~")
                                End Try

                                Try
                                    ' The default "0" is overwritten in both branches below, so
                                    ' the written value always comes from the J/N mapping unless
                                    ' drr.Item throws.
                                    ComputerRaumJN = "0"
                                    If IsDBNull(drr.Item("ComputerRaumJN")) Then
                                        ComputerRaumJN = "0"

                                    Else
                                        ComputerRaumJN = drr.Item("ComputerRaumJN")
                                        If ComputerRaumJN = "J" Then
                                            ComputerRaumJN = "1"
                                        Else
                                            ComputerRaumJN = "0"
                                        End If
                                    End If

                                    fs.Write(ComputerRaumJN & "~")
                                Catch ex As System.Exception
                                    ComputerRaumJN = "0"
                                    fs.Write("~")
                                End Try

                                Try
                                    InternetJN = "0"
                                    If IsDBNull(drr.Item("InternetJN")) Then
                                        InternetJN = "0"

                                    Else
                                        InternetJN = drr.Item("InternetJN")
                                        If InternetJN = "J" Then
                                            InternetJN = "1"
                                        Else
                                            InternetJN = "0"
                                        End If
                                    End If

                                    fs.Write(InternetJN & "~")
                                Catch ex As System.Exception
                                    InternetJN = "0"
                                    fs.Write("~")
                                End Try

                                Try
                                    BeamerJN = "0"
                                    If IsDBNull(drr.Item("BeamerJN")) Then
                                        BeamerJN = "0"

                                    Else
                                        BeamerJN = drr.Item("BeamerJN")
                                        If BeamerJN = "J" Then
                                            BeamerJN = "1"
                                        Else
                                            BeamerJN = "0"
                                        End If
                                    End If

                                    fs.Write(BeamerJN & "~")
                                Catch ex As System.Exception
                                    BeamerJN = "0"
                                    fs.Write("~")
                                End Try

                                Try
                                    If IsDBNull(drr.Item("RaumNr")) Then 'Raum_Nr
                                        RaumNr = ""
                                    Else
                                        RaumNr = RemoveLineBreaks(drr.Item("RaumNr"))
                                    End If
                                    fs.Write(RaumNr & "~")
                                Catch ex As System.Exception
                                    RaumNr = ""
                                    fs.Write("~")
                                End Try

                                Try
                                    If IsDBNull(drr.Item("SchluesselNr")) Then 'SchluesselNr
                                        SchluesselNr = ""
                                    Else
                                        SchluesselNr = RemoveLineBreaks(drr.Item("SchluesselNr"))
                                    End If
                                    fs.Write(SchluesselNr & "~")
                                Catch ex As System.Exception
                                    SchluesselNr = ""
                                    fs.Write("~")
                                End Try

                                Try
                                    If IsDBNull(drr.Item("MaxSchulZahl")) Then
                                        MaxSchulZahl = ""
                                    Else
                                        MaxSchulZahl = RemoveLineBreaks(drr.Item("MaxSchulZahl"))
                                    End If
                                    fs.Write(MaxSchulZahl & "~")
                                Catch ex As System.Exception
                                    MaxSchulZahl = ""
                                    fs.Write("~")
                                End Try

                                Try
                                    If IsDBNull(drr.Item("SchluesselNrEV")) Then 'SchluesselNrEV
                                        SchluesselNrEV = ""
                                    Else
                                        SchluesselNrEV = RemoveLineBreaks(drr.Item("SchluesselNrEV"))
                                    End If
                                    fs.Write(SchluesselNrEV & "~")
                                Catch ex As System.Exception
                                    SchluesselNrEV = ""
                                    fs.Write("~")
                                End Try

                                Try
                                    If IsDBNull(drr.Item("SchluesselNrSch")) Then
                                        SchluesselNrSch = ""
                                    Else
                                        SchluesselNrSch = RemoveLineBreaks(drr.Item("SchluesselNrSch"))
                                    End If
                                    fs.Write(SchluesselNrSch & "~")
                                Catch ex As System.Exception
                                    SchluesselNrSch = ""
                                    fs.Write("~")
                                End Try

                                Try
                                    If IsDBNull(drr.Item("Bemerkung")) Then
                                        Bemerkung = ""
                                    Else
                                        Bemerkung = RemoveLineBreaks(drr.Item("Bemerkung"))
                                    End If
                                    fs.Write(Bemerkung & "~")
                                Catch ex As System.Exception
                                    Bemerkung = ""
                                    fs.Write("~")
                                End Try

                                Try
                                    If IsDBNull(drr.Item("HauptSchArt")) Then
                                        HauptSchArt = ""
                                    Else
                                        HauptSchArt = RemoveLineBreaks(drr.Item("HauptSchArt"))
                                    End If
                                    ' WriteLine ends the record, so every line closes with "~" and
                                    ' a line break. For example, a row with RaumText "A1", QM "20"
                                    ' and all other fields DBNull gives
                                    ' "A1~20~~~~~0~~0~0~0~~~~~~~~".
                                    fs.WriteLine(HauptSchArt & "~")
                                Catch ex As System.Exception
                                    HauptSchArt = ""
                                    fs.WriteLine("~")
                                End Try

                                Dim dt As DataTable
                                Dim schulstellen_id As Integer
                                ' Takes SST_SCHULSTELLEN_ID from the first row of SVN_Schulstelle.
                                ' If the table is absent (Nothing), has no rows, or the value
                                ' cannot be converted to Integer, the bare Catch sets the id to 0.
                                Try
                                    dt = m_DS_Referenzlisten.Tables("SVN_Schulstelle")
                                    schulstellen_id = dt.Rows(0)("SST_SCHULSTELLEN_ID")
                                Catch
                                    schulstellen_id = 0
                                End Try

                                Try
                                Catch ex As System.Exception
                                    iAnz = 0
                                End Try

                                ' Reads RaumText straight from the row again instead of using the
                                ' cleaned variable. This log line can therefore show embedded line
                                ' breaks, and a missing column throws here into the per-row Catch.
                                lbxInfo.Items.Add("Der Raum: " & drr.Item("RaumText") & "  wurde in der Datenbank erstellt")
                                Me.lbxInfo.SetSelected(Me.lbxInfo.Items.Count - 1, True)

                            Catch exss As System.Exception

                            End Try
                            z += 1

                        Next

                        ' Logged after the loop no matter how many rows the per-row Catch silently
                        ' skipped, so it does not prove that every row was written in full.
                        lbxInfo.Items.Add("*****Der Export der Räume wurde erfolgreich abgeschlossen*****")
                        Me.lbxInfo.SetSelected(Me.lbxInfo.Items.Count - 1, True)

                    Else

                        ' On this branch Raum.txt is still created and holds only what
                        ' WriteDefRaum wrote. The file is closed below.
                        InfoProtokoll("Es sind keine Raumdaten zum importieren vorhanden.")

                    End If
                Else

                    FehlerProtokoll("Es sind keine Raumdaten zum importieren vorhanden. (keine Tabelle gefunden)")

                End If


                ' Closing flushes the StreamWriter's buffer. Without it, the last rows might not
                ' reach the disk on the normal path.
                fs.Close()

            Else

                ' m_ErrMessage is set after the first warning. From then on, clicking with no
                ' RAUM.SBF present returns without any message until something else sets the flag
                ' back to False.
                If m_ErrMessage = False Then

                    MessageBox.Show("Sie haben ihre S-Plan-Dateien noch nicht importiert")
                    m_ErrMessage = True

                End If

                ' Returns before any output file is created, so fs is still Nothing and nothing
                ' needs closing.
                Exit Sub
            End If

        Catch ex As System.Exception
            ' Catches anything not handled per field or per row, for example a failure to create
            ' the output file, closes the file if it was created and shows a generic message.
            If Not fs Is Nothing Then fs.Close()
            MessageBox.Show("Es gab einen unbekannten Fehler.")
        End Try

    End Sub
#End Region


End Class
