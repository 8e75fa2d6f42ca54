' Writes the inventory table INVENTAR.SBF, taken from the "d" subfolder of
' m_Steuerung.GetMerkerSplan() and loaded through popIT, to Inventar.txt under GetRoot() as one
' tilde-separated line per row. Progress goes to lbxInfo and ToolStripProgressBar1. The form is
' switched off with activateForm(False) for the whole run and switched back on in the Finally
' block, which also runs on cancel, early exit and error. Between rows, cancellation is checked by
' reading the caption of btnAbbrechen.
Imports System.IO

Partial Public Class MasterForm
    Inherits System.Windows.Forms.Form

    Private Sub btnIMPInventar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnIMPInventar.Click
        ' The writer is declared outside the Try so the outer Catch can still close it if an
        ' exception happens after the file was opened.
        Dim swInventar As StreamWriter = Nothing
        Try
            Dim i As Integer
            Dim asvdbPath As String
            Dim InventarID As String
            Dim AbtNr As String
            Dim BeschaffDatum As String
            Dim RaumNr As String
            Dim InventarNr As String
            Dim Anzahl As String
            Dim Kaufpreis As String
            Dim Gegenstand As String
            Dim VDEPruefgJN As String
            ' This call pairs with activateForm(True) in Finally, so every exit path, including
            ' both Exit Sub statements, turns the form back on.
            activateForm(False)

            asvdbPath = GetRoot()
            i = 1

            ' The export needs INVENTAR.SBF to exist. If it is missing, no output file is created
            ' and only the one-time message further down is shown.
            If File.Exists(m_Steuerung.GetMerkerSplan() & "\d\" & "INVENTAR.SBF") Then
                '----------------------
                ' Datentransfer Inventar
                '-----------------------
                Dim ds As DataSet
                Cursor = Cursors.WaitCursor
                ' CreateText overwrites an existing Inventar.txt. The root is joined to the name
                ' without a separator, so the file lands inside that folder only if GetRoot()
                ' returns a path ending in one.
                swInventar = File.CreateText(GetRoot() & "Inventar.txt")
                ' WriteDefInventar receives the writer before any data row, so whatever it writes
                ' comes before the records.
                WriteDefInventar(swInventar)
                ds = New DataSet
                ' A copy is added because a DataTable can belong to only one DataSet. Adding the
                ' table returned by popIT directly would throw if it already belongs to another
                ' set.
                ds.Tables.Add(popIT("INVENTAR.SBF").Copy)

                If ds.Tables.Count > 0 Then
                    If ds.Tables(0).Rows.Count > 0 Then
                        lbxInfo.Items.Add("*****Der Export des Inventars wurde gestartet*****")
                        lbxInfo.SetSelected(lbxInfo.Items.Count - 1, True)
                        Try
                            ' The bar starts at 0 and gets one PerformStep per row. For example, 5
                            ' rows give Maximum 4, so the bar fills after four steps and the fifth
                            ' is held at the maximum.
                            ToolStripProgressBar1.Maximum = ds.Tables(0).Rows.Count - 1
                        Catch ex As Exception
                            ToolStripProgressBar1.Maximum = 10
                        End Try
                        ToolStripProgressBar1.Step = 1
                        ToolStripProgressBar1.Value = 0

                        For Each dr As DataRow In ds.Tables(0).Rows


                            ' DoEvents lets queued UI messages, such as a click that changes
                            ' btnAbbrechen's caption, be handled between rows. Without it the
                            ' cancel check below could never see a change during the loop.
                            System.Windows.Forms.Application.DoEvents()

                            ' Cancel is recognised only when the caption is exactly
                            ' "abbrechen....". Rows already written stay in the file, which is
                            ' closed here and so left with a partial export.
                            If btnAbbrechen.Text = "abbrechen...." Then
                                ToolStripProgressBar1.Value = 0
                                lbxInfo.Items.Add("*****Der Export des Inventars wurde abgebrochen*****")
                                lbxInfo.SetSelected(lbxInfo.Items.Count - 1, True)
                                swInventar.Close()
                                Exit Sub
                            End If
                            ToolStripProgressBar1.PerformStep()
                            ' Each field has its own Try, so a failing field still writes its "~"
                            ' and later columns keep their positions. This outer Try swallows
                            ' anything else, so one bad row does not end the loop.
                            Try

                                Try
                                    ' dr.Item throws if the column does not exist, and the Catch
                                    ' then writes an empty field. A missing column and a null
                                    ' value give the same output.
                                    If IsDBNull(dr.Item("InventarID")) Then
                                        InventarID = ""
                                    Else
                                        InventarID = RemoveLineBreaks(dr.Item("InventarID"))
                                    End If
                                    ' Every field, the last one included, is followed by "~". A
                                    ' row with all nulls therefore becomes nine tildes and no
                                    ' other text.
                                    swInventar.Write(InventarID & "~")
                                    lbxInfo.SetSelected(lbxInfo.Items.Count - 1, True)
                                Catch ex As Exception
                                    InventarID = ""
                                    swInventar.Write("~")
                                End Try
                                Try
                                    If IsDBNull(dr.Item("AbtNr")) Then
                                        AbtNr = ""
                                    Else
                                        AbtNr = RemoveLineBreaks(dr.Item("AbtNr"))
                                    End If
                                    swInventar.Write(AbtNr & "~")
                                Catch ex As Exception
                                    AbtNr = ""
                                    swInventar.Write("~")
                                End Try
                                Try
                                    If IsDBNull(dr.Item("BeschaffDatum")) Then
                                        BeschaffDatum = ""
                                    Else
                                        ' Dates are written as dd.MM.yyyy. If CDate cannot convert
                                        ' the value, the Catch writes only the separator.
                                        BeschaffDatum = Format(CDate(dr.Item("BeschaffDatum")), "dd.MM.yyyy")
                                    End If
                                    swInventar.Write(BeschaffDatum & "~")
                                Catch ex As Exception
                                    swInventar.Write("~")
                                End Try
                                Try
                                    If IsDBNull(dr.Item("RaumNr")) Then
                                        RaumNr = ""
                                    Else
                                        RaumNr = RemoveLineBreaks(dr.Item("RaumNr"))
                                    End If
                                    swInventar.Write(RaumNr & "~")
                                Catch ex As Exception
                                    RaumNr = ""
                                    swInventar.Write("~")
                                End Try
                                Try
                                    If IsDBNull(dr.Item("InventarNr")) Then
                                        InventarNr = ""
                                    Else
                                        InventarNr = RemoveLineBreaks(dr.Item("InventarNr"))
                                    End If
                                    swInventar.Write(InventarNr & "~")
                                Catch ex As Exception
                                    InventarNr = ""
                                    swInventar.Write("~")
                                End Try
                                Try
                                    If IsDBNull(dr.Item("Gegenstand")) Then
                                        Gegenstand = ""
                                    Else
                                        Gegenstand = RemoveLineBreaks(dr.Item("Gegenstand"))
                                    End If
                                    swInventar.Write(Gegenstand & "~")
                                Catch ex As Exception
                                    Gegenstand = ""
                                    swInventar.Write("~")
                                End Try
                                ' The field order in the file is InventarID, AbtNr, BeschaffDatum,
                                ' RaumNr, InventarNr, Gegenstand, Anzahl, Kaufpreis, VDEPruefgJN.
                                ' It differs from the declaration order, so the reader of this
                                ' file must follow this sequence. An empty or failed Gegenstand is
                                ' logged with an empty name.
                                lbxInfo.Items.Add("Gegenstand: " & Gegenstand & " wurde hinzugefügt !")
                                lbxInfo.SetSelected(lbxInfo.Items.Count - 1, True)
                                Try
                                    If IsDBNull(dr.Item("Anzahl")) Then
                                        Anzahl = ""
                                    Else
                                        ' Anzahl and Kaufpreis skip RemoveLineBreaks and are converted to String
                                        ' implicitly. A decimal price therefore follows the
                                        ' current culture, e.g. 12.5 becomes "12,5" under German
                                        ' settings.
                                        Anzahl = dr.Item("Anzahl")
                                    End If
                                    swInventar.Write(Anzahl & "~")
                                Catch ex As Exception
                                    swInventar.Write("~")
                                End Try
                                Try
                                    If IsDBNull(dr.Item("Kaufpreis")) Then
                                        Kaufpreis = ""
                                    Else
                                        Kaufpreis = dr.Item("Kaufpreis")
                                    End If
                                    swInventar.Write(Kaufpreis & "~")
                                Catch ex As Exception
                                    swInventar.Write("~")
                                End Try
                                Try
                                    If IsDBNull(dr.Item("VDEPruefgJN")) Then
                                        VDEPruefgJN = ""
                                    Else
                                        VDEPruefgJN = RemoveLineBreaks(dr.Item("VDEPruefgJN"))
                                    End If
                                    ' Only this last field uses WriteLine, and its Catch does too,
                                    ' so each processed row ends its line even when VDEPruefgJN
                                    ' fails.
                                    swInventar.WriteLine(VDEPruefgJN & "~")
                                Catch ex As Exception
                                    swInventar.WriteLine("~")
                                End Try
                            Catch ex As Exception
                            End Try

                            i = i + 1
                        Next
                        lbxInfo.Items.Add("*****Der Export des Inventars wurde erfolgreich abgeschlossen*****")
                        lbxInfo.SetSelected(lbxInfo.Items.Count - 1, True)


                    Else
                        System.Windows.Forms.MessageBox.Show("Es sind keine Inventardaten zum importieren vorhanden.")
                    End If
                Else
                    System.Windows.Forms.MessageBox.Show("Es sind keine Inventardaten zum importieren vorhanden. (keine Tabelle gefunden)")
                End If
                ' Closing flushes the buffered writer. It is reached after a finished export as
                ' well as after either "keine Inventardaten" message.
                swInventar.Close()
            Else
                ' m_ErrMessage is set here and not cleared in this handler, so the missing-S-Plan
                ' message is shown at most once while the flag stays True.
                If m_ErrMessage = False Then
                    System.Windows.Forms.MessageBox.Show("Sie haben ihre S-Plan-Dateien noch nicht importiert")
                    m_ErrMessage = True
                End If
            End If

            ' Finally still runs after this Exit Sub, so the form is reactivated on the normal
            ' path too.
            Exit Sub
        Catch ex As Exception
            ' Closing here flushes the rows written before the error, so Inventar.txt is left
            ' holding a partial export.
            If Not swInventar Is Nothing Then swInventar.Close()
            System.Windows.Forms.MessageBox.Show("Es gab einen unbekannten Fehler.")
        Finally
            activateForm(True)
        End Try
    End Sub

End Class
