' Two button handlers turn tables loaded through popIT into tilde-separated text files in the
' folder GetRoot returns, and each file begins with whatever its WriteDef routine writes. The
' absence export reads ABWTAGE and ABWGRUND and writes one fifteen-field line per absence row,
' looking up the reason text in the second table. While it runs it reports progress through
' ToolStripProgressBar1 and lbxInfo and checks between rows for cancellation. The course-choice
' export loads five tables, makes sure the columns it needs exist, and hands them with an empty
' result template to ImpSPkurswahl.FillSVN_SCHUELER_KURSWAHL, then writes that method's rows as
' nine-field lines to Kurswahl.txt. Every field, the last one included, is followed by "~".
Imports System.IO
Imports System.Data.OleDb
Imports System.Xml
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Security.Cryptography
Imports System.Data.Odbc
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports System.Web.Mail


Partial Public Class MasterForm
    Inherits System.Windows.Forms.Form

#Region "Export Splan Abwesenheit"

    ''' <summary>
    ''' Writes Statistik.txt from the absence tables. A field that cannot be read falls back to an
    ''' empty string or "0" on its own, so one bad column never drops a record. An exception that
    ''' escapes a record is logged to lbxInfo and the loop moves on to the next row.
    ''' </summary>
    Private Sub btnIMPStatistik_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPESStatistik.Click
        ' File.CreateText replaces any existing Statistik.txt before the source files are checked,
        ' so when they are missing the file keeps only what WriteDefStatistik wrote.
        Dim mySW As StreamWriter = File.CreateText(GetRoot() & "Statistik.txt")
        WriteDefStatistik(mySW)
        Dim ds_ABWTage As DataSet
        Dim ds_ABWGRUND As DataSet
        Dim i As Integer = 1
        Try
            activateForm(False)
            ' Both tables must be present in the "\d" subfolder of the Splan path; if either is
            ' absent, only a log line is produced and no rows are written.
            If System.IO.File.Exists(m_Steuerung.GetMerkerSplan & "\d\ABWTAGE.SBF") And System.IO.File.Exists(m_Steuerung.GetMerkerSplan & "\d\ABWGRUND.SBF") = True Then
                lbxInfo.Items.Add("*****Der Export der Tabelle ABWTage wurde gestartet*****")
                lbxInfo.SetSelected(lbxInfo.Items.Count - 1, True)

                ds_ABWTage = New DataSet
                Try
                    ' Copy() gives a table that belongs to no DataSet, which Tables.Add requires.
                    ' If popIT throws, the writer is closed before leaving so the file is not held
                    ' open.
                    ds_ABWTage.Tables.Add(popIT("ABWTAGE.SBF").Copy())

                Catch ex As Exception
                    MessageBox.Show("Benötigte Splanimporte konnten nicht gefunden werden.")
                    mySW.Close()
                    Exit Sub
                End Try
                Try
                    ' The bar moves one step per row. With 5 rows the maximum is 4, and
                    ' PerformStep stops at the maximum, so the bar ends full. An empty table gives
                    ' -1, which the Maximum setter rejects, so the catch falls back to 10.
                    ToolStripProgressBar1.Maximum = ds_ABWTage.Tables(0).Rows.Count - 1
                Catch ex As Exception
                    ToolStripProgressBar1.Maximum = 10
                End Try
                ToolStripProgressBar1.Step = 1
                ToolStripProgressBar1.Value = 0

                ds_ABWGRUND = New DataSet
                Try
                    ds_ABWGRUND.Tables.Add(popIT("ABWGRUND.SBF").Copy())

                Catch ex As Exception
                    MessageBox.Show("Benötigte Splanimporte konnten nicht gefunden werden.")
                    mySW.Close()
                    Exit Sub
                End Try
                For Each row As DataRow In ds_ABWTage.Tables(0).Rows
                    ' DoEvents processes pending window messages between rows. This keeps the form
                    ' responsive and lets the check below see a change to the cancel button's
                    ' caption made by another handler.
                    Application.DoEvents()

                    ' Cancelling stops at a row boundary: lines already written stay in the file,
                    ' the writer is closed and the bar is reset to zero.
                    If btnAbbrechen.Text = "abbrechen...." Then
                        ToolStripProgressBar1.Value = 0
                        lbxInfo.Items.Add("*****Der Export der Tabelle ABWTage wurde abgebrochen*****")
                        lbxInfo.SetSelected(lbxInfo.Items.Count - 1, True)

                        mySW.Close()
                        Exit Sub
                    Else
                        ' The bar advances before the row is written, so a row that later fails
                        ' still counts as progress.
                        ToolStripProgressBar1.PerformStep()
                        Try


                            ' Each field starts at its fallback value, "" for text and "0" for
                            ' counts and indexes. That value is what gets written when reading the
                            ' column throws.
                            Dim LehrerKZ As String = ""
                            Dim VonDatum As String = ""
                            Dim BisDatum As String = ""
                            Dim Zeitraum As String = ""
                            Dim AbwText As String = ""
                            Dim AbwMittel As String = ""
                            Dim DatumAlsZahl As String = CStr(0)
                            Dim IDXLehrtage As String = CStr(0)
                            Dim AnzahlderTage As String = CStr(0)
                            Dim AnzahlUntTage As String = CStr(0)
                            Dim Erfassungsjahr As String = ""
                            Dim VorAnfrage As String = CStr(0)
                            Dim Nutzer As String = ""
                            Dim PESAbwesenheitsgrund As String = ""
                            Dim PESBetreuungsart As String = ""

                            Try
                                ' A missing column makes row.Item throw, and the catch then writes
                                ' an empty field instead. Line breaks are stripped here because a
                                ' break inside the value would split the record across two lines
                                ' of the output.
                                LehrerKZ = RemoveLineBreaks(row.Item("LehrerKZ").ToString())
                            Catch ex As Exception
                                LehrerKZ = ""
                            End Try
                            mySW.Write(LehrerKZ & "~")
                            Try
                                PESAbwesenheitsgrund = row.Item("PESAbwesenheitsgrund").ToString()
                            Catch ex As Exception
                                PESAbwesenheitsgrund = ""
                            End Try
                            mySW.Write(PESAbwesenheitsgrund & "~")

                            Try
                                Erfassungsjahr = row.Item("Erfassungsjahr").ToString()
                            Catch ex As Exception
                                Erfassungsjahr = ""
                            End Try
                            mySW.Write(Erfassungsjahr & "~")
                            Try
                                VorAnfrage = row.Item("VoranfrageJN").ToString()
                            Catch ex As Exception
                                VorAnfrage = CStr(0)
                            End Try
                            mySW.Write(VorAnfrage & "~")
                            Try
                                Nutzer = row.Item("Nutzer").ToString()
                            Catch ex As Exception
                                Nutzer = ""
                            End Try
                            mySW.Write(Nutzer & "~")
                            Try
                                AnzahlUntTage = row.Item("AnzahlUntTage").ToString()
                            Catch ex As Exception
                                AnzahlUntTage = CStr(0)
                            End Try
                            mySW.Write(AnzahlUntTage & "~")

                            Try
                                ' The stored value is parsed with CDate using the current culture
                                ' and rewritten as two-digit day, two-digit month and four-digit
                                ' year separated by dots. An empty or DBNull value fails to parse
                                ' and leaves the field empty.
                                VonDatum = Format(CDate(row.Item("vonDatum").ToString()), "dd.MM.yyyy")
                            Catch ex As Exception
                                VonDatum = ""
                            End Try
                            mySW.Write(VonDatum & "~")
                            Try
                                BisDatum = Format(CDate(row.Item("bisDatum").ToString()), "dd.MM.yyyy")
                            Catch ex As Exception
                                BisDatum = ""
                            End Try
                            mySW.Write(BisDatum & "~")
                            Try
                                Zeitraum = row.Item("Zeitraum").ToString()
                            Catch ex As Exception
                                Zeitraum = ""

                            End Try
                            mySW.Write(Zeitraum & "~")
                            ' zu jedem abwgrund gibt es einen Text in der abwgründtabelle
                            ' bischen komplizierter
                            Try
                                ' Scans ABWGRUND linearly for the first row whose AbwGrund matches
                                ' as a string, so each absence costs one pass over the reason
                                ' table. With no match AbwText stays "". "k.A." is written only
                                ' when the scan throws, for instance when an AbwGrund column is
                                ' missing.
                                For Each row2 As DataRow In ds_ABWGRUND.Tables(0).Rows
                                    If row.Item("AbwGrund").ToString() = row2.Item("AbwGrund").ToString() Then
                                        AbwText = row2.Item("AbwText").ToString()
                                        Exit For
                                    End If
                                Next
                            Catch ex As Exception
                                AbwText = "k.A."
                            End Try


                            mySW.Write(AbwText & "~")
                            Try
                                AbwMittel = row.Item("Erläuterungen").ToString()
                            Catch ex As Exception
                                AbwMittel = ""
                            End Try
                            mySW.Write(AbwMittel & "~")
                            Try
                                DatumAlsZahl = row.Item("DatumAlsZahl").ToString()
                            Catch ex As Exception
                                DatumAlsZahl = CStr(0)
                            End Try
                            mySW.Write(DatumAlsZahl & "~")
                            Try
                                IDXLehrtage = row.Item("IDXLehrTage").ToString()
                            Catch ex As Exception
                                IDXLehrtage = CStr(0)
                            End Try
                            mySW.Write(IDXLehrtage & "~")
                            Try
                                AnzahlderTage = row.Item("AnzahlderTage").ToString()
                            Catch ex As Exception
                                AnzahlderTage = CStr(0)
                            End Try
                            mySW.Write(AnzahlderTage & "~")


                            Try
                                PESBetreuungsart = row.Item("PESBetreuungsart").ToString()
                            Catch ex As Exception
                                PESBetreuungsart = ""
                            End Try
                            ' WriteLine ends the record after PESBetreuungsart, giving fifteen
                            ' fields in the fixed order LehrerKZ, PESAbwesenheitsgrund,
                            ' Erfassungsjahr, VoranfrageJN, Nutzer, AnzahlUntTage, vonDatum,
                            ' bisDatum, Zeitraum, reason text, Erläuterungen, DatumAlsZahl,
                            ' IDXLehrTage, AnzahlderTage, PESBetreuungsart. Moving or dropping one
                            ' shifts every later column in the file.
                            mySW.WriteLine(PESBetreuungsart & "~")
                            Try
                                lbxInfo.Items.Add("Datensatz hinzugefügt für: " & LehrerKZ)
                                lbxInfo.SetSelected(lbxInfo.Items.Count - 1, True)
                            Catch ex As Exception
                                lbxInfo.Items.Add("Fen " & vbNewLine & ex.Message)
                            End Try
                        Catch ex As Exception
                            ' Catches anything that escapes the per-field handlers; the record is
                            ' reported and the loop continues with the next row.
                            lbxInfo.Items.Add("Fehler: Beim Anlegen eines DatenSatzes ist ein Fehler aufgetreten " & vbNewLine & ex.Message)
                        End Try
                        i = i + 1
                    End If
                Next

                ' INFOS AN USER
                lbxInfo.Items.Add("*****Der Export der Tabelle ABWTage wurde erfolgreich abgeschlossen*****")
                lbxInfo.SetSelected(lbxInfo.Items.Count - 1, True)

                Try
                    i = 1
                    For Each row As DataRow In ds_ABWGRUND.Tables(0).Rows
                        i = i + 1
                    Next

                Catch ex As Exception

                End Try
            Else
                ' Reached when either source file is missing; Statistik.txt then holds only its
                ' header.
                lbxInfo.Items.Add("+++++++++Files ABWTage.xml oder ABWGRUND.xml oder RefBibliothek.xml nicht vorhanden+++++++++++++++++")
                lbxInfo.SetSelected(lbxInfo.Items.Count - 1, True)
            End If

        Catch ex As Exception
            MessageBox.Show("Benötigte Splanimporte konnten nicht gefunden werden.")

        End Try

        mySW.Close()

    End Sub
#End Region

#Region "Import Kurswahlen"
    ''' <summary>
    ''' Builds Kurswahl.txt from five Splan tables. The tables are copied into separate DataSets,
    ''' the result template dt_Ret is given its column set, and
    ''' ImpSPkurswahl.FillSVN_SCHUELER_KURSWAHL combines them.
    ''' </summary>
    Private Sub btnImpKursDatenSCH_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnImpKursDatenSCH.Click
        '*****************
        ' NICHT LÖSCHEN
        ' ******************
        Dim ds_SVNSchueler As DataSet
        Dim ds_OBKopf As DataSet
        Dim ds_SVNKurse As DataSet
        Dim ds_Kurswahl As DataSet
        Dim ds_KURWA As DataSet
        Dim dt_Ret As DataTable
        Dim myPath As String = GetRoot()
        ds_SVNSchueler = New DataSet
        ds_OBKopf = New DataSet
        ds_Kurswahl = New DataSet
        ds_SVNKurse = New DataSet

        ds_KURWA = New DataSet

        dt_Ret = New DataTable

        Dim i As Integer = 1
        Try


            ' All five loads share one Try, so if any of them fails the handler stops before
            ' writing anything, showing a message only when m_ErrMessage is set. Copy() detaches
            ' each table so Tables.Add accepts it.
            ds_SVNSchueler.Tables.Add(popIT("ABIDATEN.SBF").Copy())
            ds_OBKopf.Tables.Add(popIT("OBKOPF.SBF").Copy())
            ds_Kurswahl.Tables.Add(popIT("FACHWAHL.SBF").Copy())
            ds_SVNKurse.Tables.Add(popIT("KURSE.SBF").Copy())
            ds_KURWA.Tables.Add(popIT("KURSBELG.SBF").Copy())
        Catch ex As Exception
            If m_ErrMessage = True Then
                MessageBox.Show("Benötigte Splanimporte(Oberstufe) konnten nicht gefunden werden.")
            End If

            Exit Sub
        End Try
        Try


            Dim zw1 As String = "Select * from SCHUELER_KURSWAHL where KW_SCH_SCHUELER_ID =0 "
            dt_Ret = New DataTable
            Dim zw As String
            Try
                ' Columns("name") returns Nothing for an unknown column, so reading ColumnName
                ' throws and the catch adds the column as a String column. On the fresh dt_Ret
                ' every probe fails, so all eleven columns are added in this order.
                zw = dt_Ret.Columns("SPLANFachKZ").ColumnName
            Catch ex As Exception
                dt_Ret.Columns.Add("SPLANFachKZ")
            End Try
            Try
                zw = dt_Ret.Columns("KW_KURSNUMMER_GESAMT").ColumnName
            Catch ex As Exception
                dt_Ret.Columns.Add("KW_KURSNUMMER_GESAMT")
            End Try
            Try
                zw = dt_Ret.Columns("KW_KURSNUMMER_1_1").ColumnName
            Catch ex As Exception
                dt_Ret.Columns.Add("KW_KURSNUMMER_1_1")
            End Try
            Try
                zw = dt_Ret.Columns("KW_KURSNUMMER_1_2").ColumnName
            Catch ex As Exception
                dt_Ret.Columns.Add("KW_KURSNUMMER_1_2")
            End Try
            Try
                zw = dt_Ret.Columns("KW_KURSNUMMER_2_1").ColumnName
            Catch ex As Exception
                dt_Ret.Columns.Add("KW_KURSNUMMER_2_1")
            End Try
            Try
                zw = dt_Ret.Columns("KW_KURSNUMMER_2_2").ColumnName
            Catch ex As Exception
                dt_Ret.Columns.Add("KW_KURSNUMMER_2_2")
            End Try
            Try
                zw = dt_Ret.Columns("KW_IST_MUENDL_PRUEFUNG").ColumnName
            Catch ex As Exception
                dt_Ret.Columns.Add("KW_IST_MUENDL_PRUEFUNG")
            End Try
            Try
                zw = dt_Ret.Columns("KW_IST_SCHRIFTL_PRUEFUNG").ColumnName
            Catch ex As Exception
                dt_Ret.Columns.Add("KW_IST_SCHRIFTL_PRUEFUNG")
            End Try
            Try
                zw = dt_Ret.Columns("KW_SCHUELER_KURSWAHL_ID").ColumnName
            Catch ex As Exception
                dt_Ret.Columns.Add("KW_SCHUELER_KURSWAHL_ID")
            End Try

            Try
                zw = dt_Ret.Columns("KW_SCH_SCHUELER_ID").ColumnName
            Catch ex As Exception
                dt_Ret.Columns.Add("KW_SCH_SCHUELER_ID")
            End Try
            Try
                zw = dt_Ret.Columns("KW_KST_KLASSE_STUNDENTAFEL_ID").ColumnName
            Catch ex As Exception
                dt_Ret.Columns.Add("KW_KST_KLASSE_STUNDENTAFEL_ID")
            End Try
            Try
                ' The same probe on the loaded tables adds NBW_Mdl and NF only when popIT did not
                ' supply them, so FillSVN_SCHUELER_KURSWAHL always receives tables with those
                ' columns.
                zw = ds_SVNSchueler.Tables(0).Columns("NBW_Mdl").ColumnName
            Catch ex As Exception
                ds_SVNSchueler.Tables(0).Columns.Add("NBW_Mdl")
            End Try
            Try
                zw = ds_OBKopf.Tables(0).Columns("NF").ColumnName
            Catch ex As Exception
                ds_OBKopf.Tables(0).Columns.Add("NF")
            End Try
            Dim dt_KURSTEMP As DataTable = New DataTable
            ' If this throws, a message is shown and the export stops before Kurswahl.txt is
            ' created, so an earlier export stays.
            Try
                dt_KURSTEMP = ImpSPkurswahl.FillSVN_SCHUELER_KURSWAHL(ds_SVNSchueler.Tables(0), ds_OBKopf.Tables(0), ds_Kurswahl.Tables(0), ds_SVNKurse.Tables(0), ds_KURWA.Tables(0), dt_Ret)

            Catch ex As Exception
                MessageBox.Show("class ImpSPKurswahl " & vbNewLine & ex.Message)
                Exit Sub
            End Try


            ' CreateText replaces any earlier Kurswahl.txt, and WriteDefKurswahl writes to it
            ' before any data row.
            Dim mysw As StreamWriter = File.CreateText(GetRoot() & "Kurswahl.txt")
            WriteDefKurswahl(mysw)
            Dim istschriftlich As Integer
            Dim ismuendlich As Integer
            For Each row As DataRow In dt_KURSTEMP.Rows
                Try
                    ' Both exam flags are converted before any write. A row whose flag is DBNull
                    ' or non-numeric therefore throws before anything is written for it, and it is
                    ' left out of the file after a message box.
                    istschriftlich = CInt(row.Item("KW_IST_SCHRIFTL_PRUEFUNG"))
                    ismuendlich = CInt(row.Item("KW_IST_MUENDL_PRUEFUNG"))
                    ' Each line holds the pupil id, the written-exam flag, the oral flag,
                    ' KW_KURSNUMMER_GESAMT, the four KW_KURSNUMMER_x_y values and SPLANFachKZ;
                    ' flags 1 and 0 appear as "1~0~". Here and on the last field, + with an Object
                    ' operand is resolved at run time by the value's type, unlike the plain string
                    ' joining that & does on the other fields.
                    mysw.Write(row.Item("KW_SCH_SCHUELER_ID") + "~")
                    mysw.Write(istschriftlich.ToString & "~")
                    mysw.Write(ismuendlich.ToString & "~")
                    mysw.Write(row.Item("KW_KURSNUMMER_GESAMT").ToString & "~")

                    mysw.Write(row.Item("KW_KURSNUMMER_1_1").ToString & "~")
                    mysw.Write(row.Item("KW_KURSNUMMER_1_2").ToString & "~")
                    mysw.Write(row.Item("KW_KURSNUMMER_2_1").ToString & "~")
                    mysw.Write(row.Item("KW_KURSNUMMER_2_2").ToString & "~")

                    mysw.WriteLine(row.Item("SPLANFachKZ") + "~")
                Catch ex As Exception
                    ' Shows one message box per failing row and then continues the loop, so
                    ' several bad rows mean several dialogs.
                    MessageBox.Show("Fehler beim Ausführen der Abfrage" & vbNewLine & ex.Message)
                End Try
            Next
            mysw.Close()
        Catch ex As Exception
            ' Errors outside the per-row handler, such as failing to create Kurswahl.txt, are
            ' reported only when m_ErrMessage is True.
            If m_ErrMessage = True Then
                MessageBox.Show("class Splanimport sub btnIMPKursDatenSCH" & vbNewLine & ex.Message)

            End If
        End Try



    End Sub
#End Region

End Class
'Namespace RENDAVEX
