' Runs a table export in several steps. On load it reads reference lists from XML and loads status
' icons. The check button calls chkSPLAN for groups of SBF tables chosen by the flags in
' m_Steuerung.m_merkerAssi4, then calls startchksplanResume and the silent export. readIT, popIT
' and killDT add to, look up in and remove from the shared m_tabellen cache. Closing or leaving
' the form stops timSBFREADER and starts ca1.exe hidden.
Imports System.Data.OleDb

Partial Public Class MasterForm
    Inherits System.Windows.Forms.Form

#Region "Private Methods"

    ''' <summary>
    ''' The two Try blocks are separate, so a missing reference-list XML does not stop the icons
    ''' from loading.
    ''' </summary>
    Private Sub MasterForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            ' If the tab control has fewer than two pages, RemoveAt throws, the XML read below is
            ' skipped, and the same missing-lists message appears.
            TabControl1.TabPages.RemoveAt(1)
            m_DS_Referenzlisten.ReadXml(Application.StartupPath + "\InitReflisten.xml")

        Catch ex As Exception
            MessageBox.Show("Es wurden keine Wertelisten gefunden. Der Export kann so nur sehr lückenhaft fortgesetzt werden.")
        End Try
        ' All four icons share one Try, so if one icon fails to load, the icons after it stay
        ' unassigned and no message is shown.
        Try
            'Globale IconsSetzung
            Me.m_IconRed = New Icon(Application.StartupPath + "\smallfail.ico")
            Me.m_IconGreen = New Icon(Application.StartupPath + "\smallsuccess.ico")
            Me.m_IconYel = New Icon(Application.StartupPath + "\smalWarning.ico")
            Me.m_IconNoAct = New Icon(Application.StartupPath + "\NoAction.ico")
        Catch ex As Exception

        End Try

    End Sub
    Private Sub MasterForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' The timer only updates status during reads, so it is stopped before the helper
            ' process is started.
            timSBFREADER.Stop()

            m_proc_Reorg = New Process
            With m_proc_Reorg
                .EnableRaisingEvents = False
                With .StartInfo
                    .FileName = Application.StartupPath + "\ca1.exe"
                    .Arguments = ""
                    .Verb = "open"
                    .WindowStyle = ProcessWindowStyle.Hidden
                    ' Verb only takes effect when UseShellExecute is True.
                    .UseShellExecute = True
                End With
                Try
                    ' A start failure only shows a message box; e.Cancel is never set, so the form
                    ' still closes.
                    .Start()
                Catch ex As Exception
                    MsgBox(ex.ToString, MsgBoxStyle.Critical, "Fehler bei Aufruf der Cleanup-Suite!" + vbNewLine + "Neustart behebt das Problem.")
                End Try
            End With
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Launches the same helper as FormClosing, but each time the Leave event fires, and each run
    ''' puts a new Process in m_proc_Reorg.
    ''' </summary>
    Private Sub MasterForm_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave
        Try


            timSBFREADER.Stop()
            m_proc_Reorg = New Process
            With m_proc_Reorg
                .EnableRaisingEvents = False
                With .StartInfo
                    .FileName = Application.StartupPath + "\ca1.exe"
                    .Arguments = ""
                    .Verb = "open"
                    .WindowStyle = ProcessWindowStyle.Hidden
                    .UseShellExecute = True
                End With
                Try
                    .Start()
                Catch ex As Exception
                    MsgBox(ex.ToString, MsgBoxStyle.Critical, "Fehler bei Aufruf!")
                End Try
            End With
        Catch ex As Exception

        End Try
    End Sub


    Private Sub StartScan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartScan.Click
        ' The form is disabled before the export, and Close runs whatever InitfromSPlan returns,
        ' so FormClosing starts ca1.exe in both cases.
        Me.activateForm(False)
        If Me.InitfromSPlan Then
            MessageBox.Show("Der Export wurde abgeschlossen.")
            Try


            Catch ex As Exception

            End Try

        End If


        Me.Close()
    End Sub


#End Region

#Region "BASIS-FUNCTIONS"
    'BASISFUNKTIONEN

    Private Function readIT(ByVal tabellenname As String) As DataTable
        ' Returns a cached table, or reads it from its SBF file and caches it, keyed by the file
        ' name without its four-character extension.
        Dim tempDatta As DataTable
        tempDatta = New DataTable
        tempDatta.TableName = tabellenname
        Dim dt As DataTable
        ' Example: "LEHRER.SBF" minus four characters gives "LEHRER", which is mapped to the cache
        ' key "_EHRER". Names shorter than four characters make Left throw outside the Try.
        Dim tablename2 As String = Microsoft.VisualBasic.Left(tabellenname, tabellenname.Length - 4)
        If tablename2 = "LEHRER" Then tablename2 = "_EHRER"
        If tablename2 = "SCHUELER" Then tablename2 = "_CHUELER"

        Try
            ' The match is case-sensitive here, unlike in popIT.
            For Each dt In m_tabellen
                If dt.TableName = tablename2 Then
                    Return dt
                End If
            Next
            timSBFREADER.Start()
            Me.Text = "Tabelle " + tabellenname + " wird geöffnet."
            Dim full As String
            ' The path is the S-Plan folder plus "\d\" plus the file name, e.g.
            ' "<splan>\d\KURSE.SBF".
            full = m_Steuerung.GetMerkerSplan + "\d\" + tabellenname
            Try
                ' Read errors are swallowed. tempDatta is then still the empty table named after
                ' the full file name, and it is still listed and cached.
                tempDatta = JMJ.sbfreader.SbfReader.ReadSBF(full, "YOUR_SBF_USER", "YOUR_SBF_PASSWORD", m_Steuerung.GetMerkerSuperbase, False)
            Catch ex As Exception

            End Try

            Me.Text = "Tabelle " + tabellenname + " wurde gelesen."
            timSBFREADER.Stop()
            ListBox1.Items.Add(tabellenname)
            ' The table is cached under the TableName it came back with, and later lookups compare
            ' that name with the cut-down key.
            m_tabellen.Add(tempDatta)
        Catch ex As Exception
            MessageBox.Show("readit Schwerer Fehler! " + ex.Message)
        End Try

        Return tempDatta
    End Function

    ''' <summary>
    ''' Looks up a table only and never reads a file. On a miss it logs through InfoProtokoll and
    ''' returns an empty table named after the mapped key, so callers always get a non-null table.
    ''' </summary>
    Private Function popIT(ByVal tabellenname As String) As DataTable
        Dim tempDatta As DataTable
        tempDatta = New DataTable
        tabellenname = Microsoft.VisualBasic.Left(tabellenname, tabellenname.Length - 4)
        If tabellenname = "SCHUELER" Then tabellenname = "_CHUELER"
        ' SARCHIV is mapped here but not in readIT.
        If tabellenname = "SARCHIV" Then tabellenname = "_ARCHIV"
        If tabellenname = "LEHRER" Then tabellenname = "_EHRER"

        tempDatta.TableName = tabellenname

        Dim dt As DataTable
        Try
            For Each dt In m_tabellen
                ' The comparison ignores case, so "_Chueler" would also match "_CHUELER".
                If dt.TableName.ToLower = tabellenname.ToLower Then
                    Return dt
                End If
            Next
            InfoProtokoll("Schwerer Fehler! Tabelle nicht gefunden. Der Export der Daten ist nicht möglich." + tabellenname)

        Catch ex As Exception
            MessageBox.Show("Schwerer Fehler! " + ex.Message)
        End Try

        Return tempDatta
    End Function


    ''' <summary>
    ''' Removes the first cached table whose TableName equals s exactly, with no extension cut.
    ''' </summary>
    Private Sub killDT(ByVal s As String)
        Dim dt As DataTable

        For Each dt In m_tabellen
            If (dt.TableName = s) Then
                m_tabellen.Remove(dt)
                ' Exit For is needed because removing an item changes the list, and the enumerator
                ' would throw on its next step.
                Exit For
            End If
        Next

    End Sub

    ''' <summary>
    ''' Checks the needed tables area by area, in the order set by the flags, then starts the silent
    ''' export.
    ''' </summary>
    Private Sub btnSPlanCheck_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSPlanCheck.Click
        Me.lbxFehlerSplanStrukt.Visible = True
        Me.activateForm(False)
        Try
            lbxFehlerSplanStrukt.Items.Clear()
            If m_Steuerung.m_merkerAssi4.blStammdaten = True Then

                ' The nested chain stops at the first table for which chkSPLAN returns False, and
                ' the tables after it are not checked.
                If chkSPLAN("ABTEIL.SBF") = True Then
                    If chkSPLAN("SCHUELER.SBF") = True Then
                        If chkSPLAN("OBKOPF.SBF") = True Then
                            If chkSPLAN("FACHWAHL.SBF") = True Then
                                If chkSPLAN("KURSE.SBF") = True Then
                                    If chkSPLAN("KURSBELG.SBF") = True Then
                                        If chkSPLAN("KALENDNJ.SBF") = True Then

                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            ' Or evaluates both flags, so the certificate tables are checked once if either the
            ' certificates or the archive is selected.
            If m_Steuerung.m_merkerAssi4.blZeugnisse = True Or m_Steuerung.m_merkerAssi4.blArchiv = True Then
                If chkSPLAN("ZEUGNIS.SBF") = True Then
                    If chkSPLAN("ZDRUCK.SBF") = True Then
                        If chkSPLAN("ZEUDRUCK.SBF") = True Then

                        End If
                    End If
                End If
            End If

            If m_Steuerung.m_merkerAssi4.blZeugnisse = True Then

                Try
                    ' The SZEUNOT data is exported only if its check passes, but its table is
                    ' removed from the cache in either case.
                    If chkSPLAN("SZEUNOT.SBF") = True Then ImportZDruckZeuDruck("SZEUNOT.SBF")
                    ' The key has no ".SBF" because cached names are compared without the
                    ' extension.
                    killDT("SZEUNOT")
                Catch ex As Exception
                    If m_ErrMessage = False Then MessageBox.Show("Fehler beim Export der Zeugnisse." + vbNewLine + ex.Message)
                End Try
            End If


            If m_Steuerung.m_merkerAssi4.blStammdaten = True Or m_Steuerung.m_merkerAssi4.blArchiv = True Then
                If chkSPLAN("LAUFBAHN.SBF") = True Then
                End If
            End If

            ' These checks are independent, so one failed table does not skip the ones after it.
            If m_Steuerung.m_merkerAssi4.blStammdaten = True Then
                If chkSPLAN("LABVER.SBF") = True Then
                End If


                If chkSPLAN("SCHULDAT.SBF") = True Then
                End If

                If chkSPLAN("ABIDATEN.SBF") = True Then
                End If

                If chkSPLAN("KALENDER.SBF") = True Then

                End If

                If chkSPLAN("RAUM.SBF") = True Then

                End If

                If chkSPLAN("FAECHER.SBF") = True Then

                End If

                If chkSPLAN("BLKENN.SBF") = True Then
                End If

                If chkSPLAN("FIRMA.SBF") = True Then

                End If

                If chkSPLAN("BLKENN2.SBF") = True Then
                End If

                If chkSPLAN("SPLANDAT.SBF") Then
                End If

                If chkSPLAN("PLANDAT2.SBF") Then
                End If

                If chkSPLAN("GRPKRS.SBF") Then
                End If

                If chkSPLAN("SCHUEGRP.SBF") Then
                End If


                If chkSPLAN("KLASSEN.SBF") Then
                End If

                If chkSPLAN("LEHRER.SBF") Then
                End If

                If chkSPLAN("BENID.SBF") Then
                End If
            End If


            'Archiv Bereinigung
            Try
                ' Errors in the archive part are written to the error log.
                If m_Steuerung.m_merkerAssi4.blArchiv = True Then
                    If chkSPLAN("SZEUARCH.SBF") = True Then ImportZDruckZeuDruck("SZEUARCH.SBF")
                    ' Dropping SZEUARCH frees the cached archive certificates after export, and an
                    ' error here goes to FehlerProtokoll, not a message box.
                    killDT("SZEUARCH")
                    If chkSPLAN("SARCHIV.SBF") = True Then

                    End If
                End If
            Catch ex As Exception
                FehlerProtokoll("class Basis sub btnSPlancheck Archiv:" + vbNewLine + ex.Message)

            End Try

            If m_Steuerung.m_merkerAssi4.blVertretung = True Then
                Try
                    If chkSPLAN("LEHRER.SBF") = True Then
                        If chkSPLAN("LABVER.SBF") = True Then
                            If chkSPLAN("KALENDER.SBF") = True Then
                                If chkSPLAN("SPLANDAT.SBF") = True Then
                                    If chkSPLAN("KLASSEN.SBF") = True Then
                                        If chkSPLAN("BLKENN.SBF") = True Then
                                            If chkSPLAN("SCHULDAT.SBF") = True Then

                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                    ' The XML generation runs even when the chain above stops early.
                    Me.btnGenXML_Click(New Object, New EventArgs)

                Catch ex As Exception
                    MessageBox.Show("Globaler Fehler Export Vertretungsplan! " + vbNewLine + "Die Applikation wird beendet.")
                End Try

            End If

            Me.lbxInfo.Items.Add(" S-Plan Prüfung ist abgeschlossen")
            ' importOK is set before the resume and the export, so it is True even if those calls
            ' fail later.
            importOK = True
            Me.lbxInfo.SetSelected(Me.lbxInfo.Items.Count - 1, True)

            startchksplanResume()
            ' The form is passed as sender, and the export branches below use it in place of a
            ' real button.
            btnImportAllsilent_Click(Me, e)
        Catch ex As Exception
            FehlerProtokoll("class Basis sub btnSPlancheck 1:" + vbNewLine + ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Exports the master data in a fixed order with the archive flag False, then runs the student
    ''' export again with True when archive export is selected.
    ''' </summary>
    Private Sub btnImportAllsilent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Try

                Me.Text = "Datenausgabe wurde gestartet..."

                If m_Steuerung.m_merkerAssi4.blStammdaten = True Then
                    btnIMPLehrer_Click(sender, e)
                    btnImpAusbildungsbetr_Click(sender, e)
                    btnIMPRaum_Click(sender, e)
                    btnIMPKlassen_Click(sender, e)
                    btnIMPFächer_Click(sender, e)
                    btnIMPSchüler_Click(sender, e, False)
                    btnImpKursDatenSCH_Click(sender, e)


                    btnIMPABTEIL_Click()

                End If
                If m_Steuerung.m_merkerAssi4.blArchiv = True Then
                    btnIMPSchüler_Click(sender, e, True)

                End If
            Catch ex As Exception
                Me.Text = "Fehler! Datenausgabe..."
                ' m_ErrMessage limits the global error box to the first failure, and nothing in
                ' this file sets it back to False.
                If m_ErrMessage = False Then
                    MessageBox.Show("Globaler Exportfehler:" + ex.Message)
                    m_ErrMessage = True
                End If

            End Try
        Catch ex As Exception
            If m_ErrMessage = False Then
                MessageBox.Show("Globaler Exportfehler:" + ex.Message)
                m_ErrMessage = True
            End If
        End Try
    End Sub
#End Region

End Class
