' Checks table files in a configured folder, starts an external reorganisation program and waits
' for it by polling processes, and matches free-text values to keys of value lists held in
' m_DS_Referenzlisten. chkSPLAN reads one table through readIT, logs progress to lbxInfo and
' appends FehlerSplanStrukt records to lbxFehlerSplanStrukt. The lookup helpers filter
' SVN_SD_WERTELISTE by WL_WT_WERTE_TYP_ID and compare the input with the abbreviation, key, short
' text and long text of each row. The mapper setup methods gather the distinct values of one
' column of a student dataset into a one-column table and pass it to m_WL_Mapper. activateForm
' disables or re-enables the controls around long-running work.
Imports System.IO
Partial Public Class MasterForm

    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region


    ''' <summary>
    ''' Result grades are 0 when the table has rows, 1 when it is empty or reading fails, 2 when the
    ''' file is missing, and 3 for each class row without pupils. The method returns False only on
    ''' the cancel path and True otherwise, including when the outer Catch swallows an error.
    ''' </summary>
    Private Function chkSPLAN(ByVal tblName As String) As Boolean
        Dim fehlerSPlanStrukt As New FehlerSplanStrukt
        Try

            ' tblName must include the file extension, because it is appended unchanged after
            ' getMerkerSplan and "\d\", for example "KLASSEN.SBF".
            If System.IO.File.Exists(m_Steuerung.getMerkerSplan & "\d\" & tblName) = True Then
                lbxInfo.Items.Add(tblName & " Tabelle vorhanden ...")
                lbxInfo.SetSelected(lbxInfo.Items.Count - 1, True)

                Dim DStmp As New DataSet

                Try
                    ' Cancellation is read only from the caption of btnAbbrechen. When it matches,
                    ' the method returns before reading and adds no record.
                    If btnAbbrechen.Text = "abbrechen...." Then
                        lbxInfo.Items.Add("*****Lehrerimport abgebrochen*****")
                        lbxInfo.SetSelected(lbxInfo.Items.Count - 1, True)
                        Return False
                    End If
                    ' readIT's table becomes the only table in DStmp, so Tables(0) below refers to
                    ' it. If readIT throws, the inner Catch turns the record into a grade 1 error.
                    DStmp.Tables.Add(readIT(tblName))
                    Dim count As Integer = DStmp.Tables(0).Rows.Count
                    If count = 0 Then
                        lbxInfo.Items.Add("Tabelle " & tblName & " enthält keine Datensätze")
                        lbxInfo.SetSelected(lbxInfo.Items.Count - 1, True)
                        InfoProtokoll("Tabelle " & tblName & " enthält keine Datensätze")
                        fehlerSPlanStrukt.m_Fehlerbeschreibung = "Die Tabelle " & tblName & " enthält keine Datensätze"
                        fehlerSPlanStrukt.m_Fehlername = tblName & "_DataFehler"
                        fehlerSPlanStrukt.m_FehlerGrad = 1
                    Else
                        lbxInfo.Items.Add("Tabelle " & tblName & " enthält " & count & " Datensätze")
                        lbxInfo.SetSelected(lbxInfo.Items.Count - 1, True)

                        fehlerSPlanStrukt.m_Fehlerbeschreibung = "Tabelle " & tblName & " enthält " & count & " Datensätze"
                        fehlerSPlanStrukt.m_Fehlername = tblName & "_OK!"
                        fehlerSPlanStrukt.m_FehlerGrad = 0

                        ' The name comparison is exact and case-sensitive, so the per-class check
                        ' runs only for "KLASSEN.SBF" written in capitals.
                        If tblName = "KLASSEN.SBF" Then
                            'Jeder Klasseneintrag muss mindestens einen Schüler besitzen
                            'ansonsten kann keine Fremdschlüsselverschlüsselung erfolgen
                            Dim tmpfehlerSPlanStrukt As FehlerSplanStrukt
                            Dim row As DataRow
                            For Each row In DStmp.Tables(0).Rows
                                If row("SCHUELERZAHL") = 0 Then
                                    tmpfehlerSPlanStrukt = New FehlerSplanStrukt()
                                    tmpfehlerSPlanStrukt.m_Fehlerbeschreibung = ("Die Klasse " & row("KlassenKZ") & " enthält keine Schüler.")
                                    tmpfehlerSPlanStrukt.m_Fehlername = ("KLAFehler: " & row("KlassenKZ"))
                                    tmpfehlerSPlanStrukt.m_FehlerGrad = 3

                                    ' Class records are added inside the loop, so they appear in
                                    ' lbxFehlerSplanStrukt before the table's summary record.
                                    Me.lbxFehlerSplanStrukt.Items.Add(tmpfehlerSPlanStrukt)
                                    InfoProtokoll("Die Klasse " & row("KlassenKZ") & " enthält keine Schüler.")
                                End If

                            Next
                        End If
                    End If


                Catch ex As Exception
                    ' Any class records added before the failure stay in the list. The summary
                    ' record then reports grade 1, with the exception message on a new line.
                    fehlerSPlanStrukt.m_Fehlerbeschreibung = "Die Tabelle " & tblName & " enthält keine Datensätze" & vbCrLf & ex.Message
                    fehlerSPlanStrukt.m_Fehlername = tblName & "_DataFehler"
                    fehlerSPlanStrukt.m_FehlerGrad = 1
                End Try


            Else

                fehlerSPlanStrukt.m_Fehlerbeschreibung = "Das File " & tblName & ".xml wurde nicht im Ordner Import gefunden"
                fehlerSPlanStrukt.m_Fehlername = tblName & "_FileFehler"
                fehlerSPlanStrukt.m_FehlerGrad = 2
            End If
            ' The summary record is added once per call, after any class records. The cancel path
            ' returns before reaching this line.
            Me.lbxFehlerSplanStrukt.Items.Add(fehlerSPlanStrukt)
        Catch ex As Exception

        Finally
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Opens Proofall.sbp from the "\p\" folder with the argument SILENT and keeps the Process in
    ''' m_proc_Reorg. It returns True once the start succeeds and False when the file is missing; a
    ''' failed start only shows a message box.
    ''' </summary>
    Private Function callSPlanReorg() As Boolean
        Dim batchfile As Process
        Try

            If System.IO.File.Exists(m_Steuerung.getMerkerSplan & "\p\Proofall.sbp") Then
                batchfile = New Process
                m_proc_Reorg = batchfile
                With batchfile
                    ' No Exited event is raised, so waitForSuperbaseReorg detects the end of the
                    ' run by polling instead.
                    .EnableRaisingEvents = False
                    With .StartInfo
                        .FileName() = m_Steuerung.getMerkerSplan & "\p\Proofall.sbp"

                        .Arguments() = "SILENT"
                        .Verb() = "open"
                        .WindowStyle() = ProcessWindowStyle.Normal
                        ' Shell execution is required because the target is a document opened
                        ' through the verb "open", not an executable started directly.
                        .UseShellExecute() = True
                    End With

                    Try

                        .Start()
                        Return True


                    Catch Excp As Exception
                        MsgBox(Excp.ToString, MsgBoxStyle.Critical, "Fehler bei Aufruf!")
                    Finally
                    End Try
                End With
            Else
                MessageBox.Show("Datei Proofall.sbp wurde nicht gefunden.")
                Return False
            End If
        Catch exc As Exception
            MessageBox.Show("Vermutlich haben Sie bei der Installation von Superbase die Umgebungsvariablen nicht registriert." & exc.Message)
        End Try
    End Function


    ''' <summary>
    ''' Blocks the UI thread and checks all processes every five seconds, calling DoEvents so the
    ''' form keeps repainting. It returns only after it has first seen an ntvdm process titled
    ''' "Reorganisation..." and later sees an ntvdm process with a different title.
    ''' </summary>
    Private Sub waitForSuperbaseReorg()
        Dim processarray() As Process
        Dim hatReorgLaufen As Boolean
        While (True)
            System.Threading.Thread.Sleep(5000)
            processarray = Process.GetProcesses()
            Application.DoEvents()
            For Each ProcessR As Process In processarray
                Application.DoEvents()

                ' Reading ProcessName or MainWindowTitle can throw for processes that have exited
                ' or cannot be accessed. The empty Catch skips such entries.
                Try
                    If ProcessR.ProcessName = "ntvdm" Then
                        If ProcessR.MainWindowTitle = "Reorganisation..." Then
                            hatReorgLaufen = True
                        Else
                            If hatReorgLaufen Then
                                ' Exit While leaves both the For Each and the outer While at once.
                                Exit While
                            End If

                        End If
                    End If

                Catch ex As Exception
                End Try
            Next
        End While
    End Sub

    Private Sub btnconvert_Click()

        Try
            ' And evaluates both checks. FehlerProtokoll is written when the file from
            ' getMerkerSuperbase or the folder from getMerkerSplan does not exist.
            If System.IO.File.Exists(m_Steuerung.getMerkerSuperbase()) And System.IO.Directory.Exists(m_Steuerung.getMerkerSplan()) Then
                If System.IO.File.Exists(m_Steuerung.getMerkerSplan & "\d\SCHUELER.SBF") Then
                End If
            Else
                FehlerProtokoll("btnconvert_Click:keine Schueler.sbf vorhanden")
            End If

        Catch ex As Exception
            FehlerProtokoll("btnconvert_Click:keine Schueler.sbf vorhanden" & ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' Walks a fixed list of table file names, adding each name to ListBox1 and advancing
    ''' ToolStripProgressBar1 once per name, with the form disabled through activateForm(False).
    ''' </summary>
    Private Sub execSBFtoXML()
        Cursor = Cursors.WaitCursor
        Dim tmpStrArray As New ArrayList
        Dim basePath As String
        basePath = Application.StartupPath
        Dim strname As String

        ' An upper bound of 49 gives 50 slots, indices 0 to 49, and every slot is filled below.
        Dim myDateien() As String = New String(49) {}
        myDateien(0) = "SARCHIV.SBF"
        myDateien(1) = "INVENTAR.SBF"
        myDateien(2) = "LABVER.SBF"
        myDateien(3) = "SCHULDAT.SBF"
        myDateien(4) = "FAECHER.SBF"
        myDateien(5) = "RAUM.SBF"
        myDateien(6) = "SCHUELER.SBF"
        myDateien(7) = "LEHRER.SBF"
        myDateien(8) = "KLASSEN.SBF"
        myDateien(9) = "BLKENN.SBF"
        myDateien(10) = "BLKENN2.SBF"
        myDateien(11) = "SPLANDAT.SBF"
        myDateien(12) = "PLANDAT2.SBF"
        myDateien(13) = "KALENDER.SBF"
        myDateien(14) = "KALENDNJ.SBF"
        myDateien(15) = "SCHUEGRP.SBF"
        myDateien(16) = "GRPKRS.SBF"
        myDateien(17) = "ABWTAGE.SBF"
        myDateien(18) = "ABWGRUND.SBF"
        myDateien(19) = "FIRMA.SBF"
        myDateien(20) = "STATAUS.SBF"
        myDateien(21) = "KLASSGRP.SBF"
        myDateien(22) = "FACHWAHL.SBF"
        myDateien(23) = "SCHUE_BG.SBF"
        myDateien(24) = "OBKOPF.SBF"

        myDateien(25) = "ABIDATEN.SBF"
        myDateien(26) = "KURSBELG.SBF"
        myDateien(27) = "KURSE.SBF"
        myDateien(28) = "ZNOTEN.SBF"
        myDateien(29) = "ZEUGART.SBF"
        myDateien(30) = "ABTEIL.SBF"
        myDateien(31) = "ZDRUCK.SBF"
        myDateien(32) = "ZEUDRUCK.SBF"
        myDateien(33) = "SZEUNOT.SBF"
        myDateien(34) = "ZEUGNIS.SBF"
        myDateien(35) = "RPZBEM.SBF"
        myDateien(36) = "ZVARIS.SBF"

        myDateien(37) = "RAUMART.SBF"
        myDateien(38) = "BENID.SBF"
        myDateien(39) = "LAUFBAHN.SBF"
        myDateien(40) = "ZABSCH.SBF"
        myDateien(41) = "FACHART.SBF"
        myDateien(42) = "KURSART.SBF"

        myDateien(43) = "OBTAFEL.SBF"
        myDateien(44) = "TOBTAFEL.SBF"
        myDateien(45) = "TBS.SBF"
        myDateien(46) = "OBVOFACH.SBF"
        myDateien(47) = "BU_INDI.SBF"
        myDateien(48) = "BUCH.SBF"
        myDateien(49) = "BU_BESTA.SBF"

        For i As Integer = 0 To myDateien.Length - 1
            tmpStrArray.Add(myDateien(i))
        Next

        activateForm(False)
        Try
            ' The bar's Maximum is the name count, which is 50 here. Minimum and Value start at 1.
            ToolStripProgressBar1.Maximum() = tmpStrArray.Count
        Catch ex As Exception
            ToolStripProgressBar1.Maximum() = 10
        End Try
        ToolStripProgressBar1.Minimum() = 1
        ToolStripProgressBar1.Value() = 1
        Dim myDateiWurzel As String
        myDateiWurzel = ""
        ListBox1.Items.Clear()
        For Each strname In tmpStrArray
            strname = strname.ToUpper()
            Try
                ' A string comparison that skips entries whose first character does not sort above
                ' a space. An empty name gives "" and is skipped.
                If Strings.Left(strname, 1) > " " Then
                    ' The timer runs only while one entry is handled and is stopped in both the
                    ' normal path and the Catch.
                    timSBFREADER.Start()
                    Dim UNCName As String = m_Steuerung.getMerkerSplan & "\d\" & strname

                    ListBox1.Items.Add(strname)
                    Dim DS As New DataSet

                    timSBFREADER.Stop()
                End If

            Catch ex As Exception
                timSBFREADER.Stop()

            End Try

            ToolStripProgressBar1.PerformStep()
            Application.DoEvents()
        Next

        Cursor = Cursors.Arrow

    End Sub

    ''' <summary>
    ''' Runs showVersion repeatedly until the SteuerungAssistent sets m_Stop, then acts on
    ''' m_DialogResult. "weiter" runs the check, "cancel" closes the form, and any other value
    ''' returns False, the function's default.
    ''' </summary>
    Private Function InitfromSPlan() As Boolean
        m_Steuerung = New SteuerungAssistent(m_DS_Referenzlisten)
        m_Steuerung.setMerkerMasterschool("c:\")
        Do Until m_Steuerung.m_Stop = True
            m_Steuerung.showVersion()
        Loop
        If (m_Steuerung.m_DialogResult = "weiter") Then
            Try
                ' Check errors are fatal here: any exception from btnSPlanCheck_Click closes the
                ' form after a message.
                btnSPlanCheck_Click("", New System.EventArgs)
                Return True
            Catch ex As Exception
                MessageBox.Show("Schwerer Fehler. Die Anwendung wird beendet." & vbCrLf & ex.Message)
                Me.Close()
                Return False
            End Try

        ElseIf (m_Steuerung.m_DialogResult = "cancel") Then
            MessageBox.Show("Die Anwendung wird beendet.")
            Me.Close()
            Return False
        Else
        End If
    End Function

    ''' <summary>
    ''' btnAbbrechen is always set opposite to the other controls, so during work it is the only
    ''' enabled button.
    ''' </summary>
    Private Sub activateForm(ByVal activate As Boolean)
        If activate = True Then
            Me.StartScan.Enabled = True

            Me.TabControl1.Enabled = True

            Me.StartScan.Enabled = True
            Me.Cursor = Cursors.Arrow
            Me.ButtonProtokolle.Enabled = True
            Me.btnAbbrechen.Enabled = False
            Me.ButtonClosePRG.Enabled = True

        Else
            Me.StartScan.Enabled = False
            Me.btnAbbrechen.Enabled = True
            Me.TabControl1.Enabled = False
            Me.StartScan.Enabled = False
            Me.ButtonClosePRG.Enabled = False
            Me.ButtonProtokolle.Enabled = False
            Me.Cursor = Cursors.WaitCursor
        End If

    End Sub

    ''' <summary>
    ''' Returns the first matching row's WL_SCHLUESSEL as an Integer, or 0 for an empty Parameter or
    ''' no match. Matching is case-sensitive; the dot-stripped abbreviation lets "Dr" match a row
    ''' whose WL_KUERZEL is "Dr.".
    ''' </summary>
    Private Function GetWerteliste_WL_WERTELISTE_ID(ByVal Parameter As String, ByVal WertlisteID As String) As Integer
        Dim tmp As Integer = 0

        Try
            If Not Parameter = "" Then
                Dim tmpWL As DataTable = m_DS_Referenzlisten.Tables("SVN_SD_WERTELISTE")
                ' WertlisteID is placed inside quotes in the filter, so it must not contain a
                ' single quote, or Select throws into the outer Catch.
                Dim Werteliste() As DataRow = tmpWL.Select("WL_WT_WERTE_TYP_ID ='" & WertlisteID & "'")

                For Each row As DataRow In Werteliste

                    Try
                        If Parameter = row("WL_KUERZEL").ToString Or Parameter = row("WL_SCHLUESSEL").ToString _
                            Or Parameter = row("WL_KURZ_BEZEICHNUNG").ToString Or Parameter = row("WL_LANG_BEZEICHNUNG").ToString _
                            Or Parameter = row("WL_KUERZEL").ToString.Replace(".", "") Then
                            ' A key that does not convert to Integer throws into the inner Catch,
                            ' which shows a message and continues with the next row.
                            tmp = CType(row("WL_SCHLUESSEL").ToString, Integer)
                            Return tmp
                        End If
                    Catch ex As Exception
                        MessageBox.Show("GetWertelisteWL_WERTELISTE_ID" & ex.Message)
                    End Try

                Next
            End If

        Catch ex As Exception
            MessageBox.Show("GetWertelisteWL_WERTELISTE_ID-2" & ex.Message)
        End Try
        Return tmp
    End Function

    ''' <summary>
    ''' Case-insensitive variant that returns the key as text, or "" when nothing matches. For
    ''' example, "DR" matches a row whose WL_KUERZEL is "Dr." after dots are removed and both sides
    ''' are lowercased.
    ''' </summary>
    Private Function GetWerteliste_wl_schluessel(ByVal Parameter As String, ByVal WertlisteID As String) As String
        Dim tmp As String = ""
        Try
            If Not Parameter = "" Then
                Dim tmpWL As DataTable = m_DS_Referenzlisten.Tables("SVN_SD_WERTELISTE")
                Dim Werteliste() As DataRow = tmpWL.Select("WL_WT_WERTE_TYP_ID ='" & WertlisteID & "'")

                For Each row As DataRow In Werteliste

                    Try
                        If Parameter.ToLower = row("WL_KUERZEL").ToString.ToLower Or Parameter.ToLower = row("WL_SCHLUESSEL").ToString.ToLower _
                            Or Parameter.ToLower = row("WL_KURZ_BEZEICHNUNG").ToString.ToLower Or Parameter.ToLower = row("WL_LANG_BEZEICHNUNG").ToString.ToLower _
                            Or Parameter.ToLower = row("WL_KUERZEL").ToString.Replace(".", "").ToLower Then
                            ' The lowercase column name still resolves, because DataRow falls back
                            ' to a case-insensitive column lookup.
                            tmp = row("wl_schluessel").ToString
                            Return tmp
                        End If
                    Catch ex As Exception
                        MessageBox.Show("GetWerteliste" & ex.Message)
                    End Try

                Next
            End If


        Catch ex As Exception
            MessageBox.Show("GetWerteliste-2" & ex.Message)
        End Try
        Return tmp
    End Function

    ''' <summary>
    ''' Collects the distinct values of itemName and starts translation mapping, always passing the
    ''' literal "Wohnort" whatever itemName is.
    ''' </summary>
    Private Sub GetTranslationMapperInit(ByVal dsSchueler As DataSet, ByVal WL_Nr As String, ByVal itemName As String)

        Dim dtSource As New DataTable("Source")
        dtSource.Columns.Add("Wert")

        For Each tmpSch As DataRow In dsSchueler.Tables(0).Rows
            getWLMapperInit2(dtSource, tmpSch, itemName)
        Next

        m_WL_Mapper.StartTranslationMapping(dtSource, WL_Nr, "Wohnort")
    End Sub

    ''' <summary>
    ''' Builds the target list from value-list rows of type WL_Nr, sorted by WL_KUERZEL, and the
    ''' source list from the students' values. For "Sprache1", compared case-insensitively, the
    ''' non-empty values of Sprache1 to Sprache3 are pooled into one source list.
    ''' </summary>
    Private Sub GetWertelisteMapperInit(ByVal dsSchueler As DataSet, ByVal WL_Nr As String, ByVal itemName As String, ByVal bezValueMember As String)


        Dim tmpWL As DataTable = m_DS_Referenzlisten.Tables("SVN_SD_WERTELISTE")

        Dim Werteliste() As DataRow = tmpWL.Select("WL_WT_WERTE_TYP_ID ='" & WL_Nr & "'", " WL_KUERZEL ASC")

        ' Clone copies only the schema, so dtDest holds just the selected rows and the reference
        ' table itself is not changed.
        Dim dtDest As DataTable = tmpWL.Clone()

        For Each dR As DataRow In Werteliste
            'neu anfügen
            dtDest.Rows.Add(dR.ItemArray)
        Next

        Dim dtSource As New DataTable("Source")
        dtSource.Columns.Add("Wert")

        For Each tmpSch As DataRow In dsSchueler.Tables(0).Rows
            If (itemName.ToUpper = "Sprache1".ToUpper) Then
                'sprache1-3
                If (tmpSch("Sprache1").ToString <> "") Then
                    getWLMapperInit2(dtSource, tmpSch, "Sprache1")
                End If
                If (tmpSch("Sprache2").ToString <> "") Then
                    getWLMapperInit2(dtSource, tmpSch, "Sprache2")
                End If
                If (tmpSch("Sprache3").ToString <> "") Then
                    getWLMapperInit2(dtSource, tmpSch, "Sprache3")
                End If
            Else
                ' Unlike the language case, empty values are not filtered here, so one empty entry
                ' can reach the source list.
                getWLMapperInit2(dtSource, tmpSch, itemName)
            End If
        Next
        m_WL_Mapper.StartWlMapping(dtSource, dtDest, WL_Nr, bezValueMember)

    End Sub

    ''' <summary>
    ''' Adds a value only if an equal one is not already present. Quotes are doubled for the filter,
    ''' so "O'Brien" becomes Wert = 'O''Brien'. With the DataTable's default case-insensitive
    ''' comparison, "Berlin" and "BERLIN" count as one, and the first spelling is kept.
    ''' </summary>
    Private Sub getWLMapperInit2(ByRef dtSource As DataTable, ByVal tmpSch As DataRow, ByVal itemName As String)
        Dim selRows() As DataRow = dtSource.Select("Wert = '" & tmpSch(itemName).ToString().Replace("'", "''") & "'")
        If selRows.Length = 0 Then
            Dim dr As DataRow = dtSource.NewRow()
            dr.Item("Wert") = tmpSch(itemName).ToString()
            dtSource.Rows.Add(dr)
        End If
    End Sub

    ''' <summary>
    ''' Same source collection as GetWertelisteMapperInit, but the destination is the
    ''' svn_sd_unterrichtsfach table itself, passed without copying or filtering.
    ''' </summary>
    Private Sub GetWertelisteMapperInitSprachen(ByVal dsSchueler As DataSet, ByVal WL_Nr As String, ByVal itemName As String, ByVal bezValueMember As String)

        Dim unTable As DataTable = m_DS_Referenzlisten.Tables("svn_sd_unterrichtsfach")

        Dim dtSource As New DataTable("Source")
        dtSource.Columns.Add("Wert")
        For Each tmpSch As DataRow In dsSchueler.Tables(0).Rows
            If (itemName.ToUpper = "Sprache1".ToUpper) Then
                'sprache1-3
                If (tmpSch("Sprache1").ToString <> "") Then
                    getWLMapperInit2(dtSource, tmpSch, "Sprache1")
                End If
                If (tmpSch("Sprache2").ToString <> "") Then
                    getWLMapperInit2(dtSource, tmpSch, "Sprache2")
                End If
                If (tmpSch("Sprache3").ToString <> "") Then
                    getWLMapperInit2(dtSource, tmpSch, "Sprache3")
                End If

            Else
                getWLMapperInit2(dtSource, tmpSch, itemName)
            End If
        Next
        m_WL_Mapper.StartWlMapping(dtSource, unTable, WL_Nr, bezValueMember)
    End Sub

    ''' <summary>
    ''' Guarantees a trailing backslash: "c:\" is returned unchanged and "d:\schule" becomes
    ''' "d:\schule\". If reading the path throws, the application's startup folder plus "\" is
    ''' returned.
    ''' </summary>
    Private Function GetRoot() As String
        Try
            If Strings.Right(m_Steuerung.GetMerkerMasterschool(), 1) = "\" Then
                Return m_Steuerung.GetMerkerMasterschool()
            Else
                Return m_Steuerung.GetMerkerMasterschool() & "\"
            End If
        Catch ex As Exception
            GoTo WriteRoot
        End Try
        Exit Function
WriteRoot:
        Return (Application.StartupPath + "\")
    End Function

    ''' <summary>
    ''' Because Item is ByRef, the caller's variable loses only its carriage returns, while the
    ''' return value also loses line feeds. "a" &amp; vbCrLf &amp; "b" leaves Item as "a" &amp; vbLf
    ''' &amp; "b" and returns "ab". A Nothing Item returns "fehler bei ca".
    ''' </summary>
    Public Function RemoveLineBreaks(ByRef Item As String) As String
        Try
            Item = Item.Replace(vbCr, "")
            Return Item.Replace(vbLf, "")
        Catch ex As Exception
            Return "fehler bei ca"
        End Try
    End Function

    Private Function getFamilienStand(ByVal u_SplanTitel As String) As String
        If u_SplanTitel = "" Then
            Return ""
        Else
            ' The Integer key is converted to text, so an unmatched title yields "0" rather than
            ' "".
            Return (GetWerteliste_WL_WERTELISTE_ID(u_SplanTitel, "19"))
        End If
    End Function

    ''' <summary>
    ''' Splits a trailing house number off szStrasseNr (ByRef) and returns it. Scanning from the
    ''' end, it counts characters and stops at a character accepted by IsNumeric whose two
    ''' predecessors are not. If IsNumeric accepts digit characters, "Hauptstr. 12a" stops at "1"
    ''' after counting three, returns "12a" and leaves "Hauptstr.".
    ''' </summary>
    Private Function HausNr(ByRef szStrasseNr As String) As String
        Dim i As Integer = 0
        Dim tmpNr As String = ""
        Dim tmpStrasse As String = Trim(szStrasseNr)
        Dim ChArray() As Char = tmpStrasse.ToCharArray()
        ' The loop stops at index 2 so that ij - 2 stays in range. Inputs shorter than three
        ' characters therefore return "", and the street is only trimmed.
        For ij As Integer = (tmpStrasse.Length - 1) To 2 Step -1
            If (IsNumeric(ChArray(ij)) = True) Then
                i += 1
                If (IsNumeric(ChArray(ij - 1)) = False And IsNumeric(ChArray(ij - 2)) = False) Then
                    tmpNr = Strings.Right(tmpStrasse, i)
                    Exit For
                End If
            Else
                i += 1
            End If
        Next
        ' With no number found, tmpNr is "" and the street keeps its whole trimmed text.
        szStrasseNr = Trim(Strings.Left(tmpStrasse, (tmpStrasse.Length - tmpNr.Length)))
        Return tmpNr
    End Function
    ''' <summary>
    ''' Looks the value up under value-list type "5". An empty input, or no match, yields "0" after
    ''' conversion to String.
    ''' </summary>
    Private Function GetAABezirkID(ByVal szAABezirk As String) As String
        If (szAABezirk <> "") Then
            Return GetWerteliste_WL_WERTELISTE_ID(szAABezirk, "5")
        Else
            Return 0
        End If
    End Function

End Class
