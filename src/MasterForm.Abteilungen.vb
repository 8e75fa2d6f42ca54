Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports Microsoft.Win32
Partial Public Class MasterForm
    Inherits System.Windows.Forms.Form

#Region "Kreuztabelle Abteilung"
    Private Sub btnIMPABTEIL_Click()
        Dim zaehler As Integer
        Dim desktop As String
        Dim objWriter As System.IO.StreamWriter
        Dim oItem As DataRow
        Try
            activateForm(False)
            desktop = GetRoot()
            zaehler = 1
            ' The export needs ABTEIL.SBF in the "\d" subfolder of the path from GetMerkerSplan;
            ' without it only the missing-import message below can appear.
            If System.IO.File.Exists(m_Steuerung.GetMerkerSplan & "\d\ABTEIL.SBF") = True Then
                Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
                ' CreateText overwrites any earlier Abteilungen.txt. When blAbteilung is False the
                ' file still gets created and holds only what WriteDefAbteil writes.
                objWriter = System.IO.File.CreateText(GetRoot() + "Abteilungen.txt")
                WriteDefAbteil(objWriter)
                If m_Steuerung.m_merkerAssi4.blAbteilung = True Then
                    Dim ds As New DataSet
                    ' Copy is needed because a DataTable can belong to only one DataSet, so the
                    ' table returned by popIT cannot be added directly if it already has an owner.
                    ds.Tables.Add(popIT("ABTEIL.SBF").Copy)
                    If 0 < ds.Tables.Count Then
                        If 0 < ds.Tables(0).Rows.Count Then
                            lbxInfo.Items.Add("*****Der Export der Abteilungen wurde gestartet*****")
                            lbxInfo.SetSelected(lbxInfo.Items.Count - 1, True)
                            Try
                                ' The maximum is one less than the row count, while PerformStep
                                ' runs once per row. With 5 rows the maximum is 4, and the fifth
                                ' step stays clamped at 4.
                                ToolStripProgressBar1.Maximum = ds.Tables(0).Rows.Count - 1
                            Catch objExc As Exception
                                ToolStripProgressBar1.Maximum = 10
                            End Try
                            ToolStripProgressBar1.Step = 1
                            ToolStripProgressBar1.Value = 0
                            ' Each row becomes one line "AbtNr~AbtBez~KZAbtLeiter~NameAbtLeiter~".
                            ' A field that fails to read still writes "~", so the columns keep
                            ' their positions, e.g. "12~Einkauf~~X~".
                            For Each oItem In ds.Tables(0).Rows
                                ' DoEvents lets pending clicks run, so a cancel that changes the
                                ' button text to "abbrechen...." is seen here before the next row.
                                System.Windows.Forms.Application.DoEvents()
                                If btnAbbrechen.Text = "abbrechen...." Then
                                    ToolStripProgressBar1.Value = 0
                                    lbxInfo.Items.Add("*****Der Export der Abteilungen wurde abgebrochen*****")
                                    lbxInfo.SetSelected(lbxInfo.Items.Count - 1, True)
                                    ' Closing before leaving keeps the lines already written in
                                    ' the partial file.
                                    objWriter.Close()
                                    Exit Sub
                                End If
                                ToolStripProgressBar1.PerformStep()
                                Try
                                    Try
                                        objWriter.Write(oItem("AbtNr").ToString & "~")
                                        lbxInfo.SetSelected(lbxInfo.Items.Count - 1, True)
                                    Catch objExc As Exception
                                        objWriter.Write("~")
                                    End Try
                                    Try
                                        lbxInfo.Items.Add("Abteilung " & oItem("AbtNr").ToString & " wurde hinzugefügt !")
                                        lbxInfo.SetSelected(lbxInfo.Items.Count - 1, True)
                                    Catch objExc As Exception
                                    End Try
                                    Try
                                        objWriter.Write(oItem("AbtBez").ToString & "~")
                                    Catch objExc As Exception
                                        objWriter.Write("~")
                                    End Try
                                    Try
                                        ' The raw value is joined with +, not ToString, so a
                                        ' DBNull or a non-text value can throw; the catch then
                                        ' writes an empty field.
                                        objWriter.Write(oItem("KZAbtLeiter") + "~")
                                    Catch objExc As Exception
                                        objWriter.Write("~")
                                    End Try
                                    Try
                                        ' WriteLine ends the record, and the last field also
                                        ' carries a trailing "~".
                                        objWriter.WriteLine(oItem("NameAbtLeiter").ToString & "~")
                                    Catch objExc As Exception
                                        objWriter.WriteLine("~")
                                    End Try
                                Catch objExc As Exception
                                End Try
                                zaehler += 1
                            Next
                            lbxInfo.Items.Add("*****Der Export der Abteilungen wurde erfolgreich abgeschlossen*****")
                            lbxInfo.SetSelected(lbxInfo.Items.Count - 1, True)
                        Else
                            InfoProtokoll("Es sind keine Abteilungen vorhanden.")
                        End If
                    Else
                        MessageBox.Show("Es sind keine Abteilungsdaten zum importieren vorhanden. (keine Tabelle gefunden)")
                    End If
                End If
                objWriter.Close()
            Else
                ' The flag limits this message to the first call that finds it False; it is then
                ' set to True.
                If m_ErrMessage = False Then
                    MessageBox.Show("Sie haben ihre S-Plan-Dateien noch nicht importiert")
                    m_ErrMessage = True
                End If
            End If
        Catch objExc As Exception
            ' objWriter is only set once CreateText succeeds, so the check avoids closing a writer
            ' that was never opened.
            If Not objWriter Is Nothing Then objWriter.Close()
            MessageBox.Show("Es gab einen unbekannten Fehler.")
        End Try
    End Sub
#End Region

End Class
