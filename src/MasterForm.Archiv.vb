Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System
Imports System.IO
Imports Microsoft.Win32.Registry
Imports Microsoft.Win32.RegistryKey
Imports System.Windows.Forms
Partial Public Class MasterForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes every row of the SARCHIV.SBF table to SARCHIV.txt as one line of 130 fields. Each
    ''' field is followed by "~", so a complete line holds 130 tildes and always ends in "~" before
    ''' the line break. The order of the field blocks below is the column order of the file, so
    ''' adding, removing or moving a block shifts every later column for whatever reads the file. A
    ''' missing column, a DBNull value or a value that fails to convert becomes an empty field
    ''' rather than a dropped one, which keeps the column count fixed.
    ''' </summary>
    Private Sub btnArchiv_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnArchiv.Click

        ' Anything not caught closer to its source ends in the generic message at the end of this
        ' method. A failure before the loop (registry access, file creation, loading the table)
        ' therefore stops the export without showing a specific reason.
        Dim Output As StreamWriter = Nothing
        ' Output is declared before this Try so the Catch can test it against Nothing. It stays
        ' Nothing until CreateText succeeds, so an exception raised before the file is created
        ' skips Close in the Catch and leaves any earlier SARCHIV.txt as it was.
        Try
            Dim Reg As Microsoft.Win32.RegistryKey
            ' OpenSubKey returns Nothing when the key does not exist and does not throw. Opening a
            ' key under LocalMachine with writable set to True can throw a SecurityException for a
            ' user without write access there. That is reported only through the generic message
            ' below, before any file has been created.
            Reg = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Microsoft\Windows\Currwnt Version\Uninstall\Svp-bw 1.0_is1\InstallLocation", True)

            ' Paired with activateForm(True) in the Finally block. Finally also runs after Exit
            ' Sub and after the Catch, so every way out of this method passes True again,
            ' including cancel and the missing-file path. A throw from the registry call above
            ' skips this line but still reaches the Finally.
            Me.activateForm(False)
            Dim Directory As String
            Directory = GetRoot()

            ' NDaten goes up once per row at the end of the loop body, also for rows whose fields
            ' all fell back to empty. It therefore counts rows visited, not rows exported without
            ' a fallback.
            Dim NDaten As Integer = 1
            Dim dsArchiv As System.Data.DataSet
            ' Each value comes from the copied table, so reading a row here never touches the row
            ' objects held in the cache that popIT searches.
            Dim drArchiv As System.Data.DataRow

            ' The export runs only if SARCHIV.SBF exists in the "\d" subfolder of the path from
            ' m_Steuerung.GetMerkerSplan. popIT further down is given only the bare file name.
            If System.IO.File.Exists(m_Steuerung.GetMerkerSplan & "\d\SARCHIV.SBF") Then
                ' The wait cursor is set only once the source file has been found. The path that
                ' shows the missing-files message leaves the cursor unchanged.
                Me.Cursor = Cursors.WaitCursor


                ' File.CreateText writes UTF-8 and replaces any existing SARCHIV.txt, so each run
                ' starts a new file. The name is appended to GetRoot() with no separator in
                ' between, so GetRoot() must return a path that already ends in one. The file is
                ' created before the row count is known, so with an empty table it keeps only what
                ' WriteDefArchiv writes.
                Output = System.IO.File.CreateText(GetRoot() & "SARCHIV.txt")
                ' Runs before any row is written, so whatever it emits comes first in the file.
                WriteDefArchiv(Output)

                ' A new DataSet is built on every click. The copy added below is its only table,
                ' so index 0 in the checks and the loop always refers to that copy.
                dsArchiv = New System.Data.DataSet
                ' Copy yields a table that belongs to no DataSet. Tables.Add throws when a table
                ' already belongs to another DataSet, so adding the copy works wherever popIT
                ' keeps its table, and nothing done to the copy reaches the original. If popIT
                ' returns Nothing, the call to Copy throws and the outer handler shows the generic
                ' error.
                dsArchiv.Tables.Add(popIT("SARCHIV.SBF").Copy)

                ' After a successful Add this count is 1, so which branch runs is decided by the
                ' row count checked next.
                If dsArchiv.Tables.Count > 0 Then
                    ' With no rows, nothing is written beyond what WriteDefArchiv wrote, and only
                    ' a message box is shown.
                    If dsArchiv.Tables(0).Rows.Count > 0 Then
                        ' SetSelected on the index of the item just added scrolls the list to it.
                        ' Count - 1 is a valid index here because an item was added on the line
                        ' before.
                        Me.lbxInfo.Items.Add("*****Der Export des Schülerarchivs wurde gestartet*****")
                        Me.lbxInfo.SetSelected(Me.lbxInfo.Items.Count - 1, True)
                        ' Rows.Count is at least 1 inside this branch, so the value assigned is 0
                        ' or more. The Maximum setter throws ArgumentOutOfRangeException for
                        ' negative values.
                        Try
                            ' Maximum is Rows.Count - 1, and PerformStep runs once per row
                            ' starting from 0. The bar is therefore full one row early, and
                            ' PerformStep does not go past Maximum. With 5 rows, Maximum is 4 and
                            ' the values are 1, 2, 3, 4, 4. With one row, Maximum is 0 and the bar
                            ' stays at 0.
                            Me.ToolStripProgressBar1.Maximum = dsArchiv.Tables(0).Rows.Count - 1
                        Catch ex As Exception
                            ' Used only if setting Maximum throws; the bar then caps at 10 steps
                            ' regardless of the row count.
                            Me.ToolStripProgressBar1.Maximum = 10
                        End Try

                        ' A step of 1 pairs with one PerformStep per row, matching the Maximum set
                        ' above.
                        Me.ToolStripProgressBar1.Step = 1
                        ' Reset after Maximum is set, so a repeated run starts with an empty bar.
                        ' 0 is always in range because Minimum is not changed here.
                        Me.ToolStripProgressBar1.Value = 0
                        ' One output line per DataRow, in the order the rows have in the table.
                        For Each drArchiv In dsArchiv.Tables(0).Rows

                            ' Processes pending window messages on the UI thread, so the cancel
                            ' click, list updates and bar repaints are handled during the loop.
                            ' Without it the caption check below could not see a change until the
                            ' loop had finished. Handlers of any other enabled control can also
                            ' run at this point.
                            Application.DoEvents()
                            ' Cancellation is signalled only by this exact caption, four dots
                            ' included. The comparison is binary and case-sensitive, so the code
                            ' that sets the caption must use the identical string. The check comes
                            ' before the row is started, so a cancel never leaves a half-written
                            ' line at the end of the file.
                            If btnAbbrechen.Text = "abbrechen...." Then
                                ' The bar is emptied on cancel, so it does not keep showing the
                                ' count reached before the stop.
                                Me.ToolStripProgressBar1.Value = 0
                                ' The cancel message is added before the file is closed. It
                                ' therefore appears even if Close throws and the outer Catch shows
                                ' its generic message.
                                Me.lbxInfo.Items.Add("*****Der Export des Schülerarchivs wurde abgebrochen*****")
                                Me.lbxInfo.SetSelected(Me.lbxInfo.Items.Count - 1, True)
                                ' Closing flushes the rows written so far, and the partial file is
                                ' kept. Exit Sub leaves before the Close further down, so this is
                                ' the only Close on the cancel path.
                                Output.Close()
                                ' Leaving through Exit Sub inside the Try still runs the Finally
                                ' block, so the form is re-enabled after a cancel exactly as after
                                ' a full run.
                                Exit Sub
                            End If

                            ' Stepped before the row is written, so the bar counts rows started,
                            ' not rows finished.
                            Me.ToolStripProgressBar1.PerformStep()

                            ' Each field has its own Try, so this handler sees only exceptions
                            ' that escape a field's Catch, such as a failing Write inside one.
                            ' Those are swallowed without any message, and the loop continues with
                            ' the next row.
                            Try
                                ' Column 1 of 130 has its own Try, separate from column 2 and the
                                ' list entry. A missing SchuelerId column therefore does not stop
                                ' the name from being written or the entry from being added.
                                Try
                                    Dim SchuelerId As String
                                    ' Item with an unknown column name throws an
                                    ' ArgumentException, which the Catch below turns into an empty
                                    ' field. DBNull is tested first so that a database null
                                    ' becomes an empty field without RemoveLineBreaks being called.
                                    If IsDBNull(drArchiv.Item("SchuelerId")) Then
                                        ' A database null gives an empty first field, so the line
                                        ' begins with a bare "~". A row with SchuelerId 17 would
                                        ' begin "17~" instead.
                                        SchuelerId = ""
                                    Else
                                        ' Values are written exactly as RemoveLineBreaks returns them, and
                                        ' nothing escapes "~" or line breaks. Such characters
                                        ' inside a value shift the columns of that line or split
                                        ' it into two. This precondition holds for every field
                                        ' below.
                                        SchuelerId = RemoveLineBreaks(drArchiv.Item("SchuelerId"))
                                    End If

                                    ' The value and its separator go out in one Write. If reading
                                    ' or converting the value throws first, nothing of this field
                                    ' has been written yet, and the Catch supplies the separator
                                    ' alone.
                                    Output.Write(SchuelerId & "~")
                                    ' Reselects the current last list entry, which at this point
                                    ' is still the previous student's line or the start message.
                                    Me.lbxInfo.SetSelected(Me.lbxInfo.Items.Count - 1, True)
                                Catch ex As Exception
                                    ' A failed lookup or conversion still writes the separator, so
                                    ' the first column stays in place as an empty field.
                                    Output.Write("~")
                                End Try


                                ' Declared outside the Try so the list entry below can use it. If
                                ' the lookup throws before assignment, it stays "" and the entry
                                ' shows an empty name.
                                Dim SchuelerName As String = ""
                                ' Column 2. Its result is kept in SchuelerName because the list
                                ' entry added after this block shows it.
                                Try
                                    If IsDBNull(drArchiv.Item("SchuelerName")) Then
                                        SchuelerName = ""
                                    Else
                                        SchuelerName = RemoveLineBreaks(drArchiv.Item("SchuelerName"))
                                    End If

                                    Output.Write(SchuelerName & "~")
                                Catch ex As Exception
                                    ' Only the separator is written here, but SchuelerName keeps
                                    ' any value already assigned. When the assignment succeeded
                                    ' and only the Write failed, the list entry still shows the
                                    ' name while the file column stays empty.
                                    Output.Write("~")
                                End Try

                                ' Added for every row that reaches this point, after only the
                                ' first two fields. It does not mean the remaining fields were
                                ' found or converted.
                                Me.lbxInfo.Items.Add("Schüler: " & SchuelerName & " wurde hinzugefügt !")
                                ' The list gains one entry per row on top of the start and end
                                ' messages, so a table with 500 rows adds 502 items to lbxInfo in
                                ' one run.
                                Me.lbxInfo.SetSelected(Me.lbxInfo.Items.Count - 1, True)

                                ' Column 3 of 130. It is the only non-date column in this method
                                ' whose value skips RemoveLineBreaks; every other non-date value
                                ' passes through it.
                                Dim Vorname As String = ""
                                Try
                                    If IsDBNull(drArchiv.Item("Vorname")) Then
                                        Vorname = ""
                                    Else
                                        ' Unlike the neighbouring fields, this value is not passed
                                        ' through RemoveLineBreaks. Under Option Strict Off the Object is
                                        ' converted to String implicitly, and a value that cannot
                                        ' be converted throws into the Catch below, leaving the
                                        ' field empty.
                                        Vorname = drArchiv.Item("Vorname")
                                    End If
                                    ' A null reaches this line as an empty string, so column 3 is
                                    ' written with its separator in both the null and the non-null
                                    ' case.
                                    Output.Write(Vorname & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try

                                ' Column 4. It reads its value through RemoveLineBreaks, like
                                ' columns 2 and 6.
                                Dim Geburtsname As String = ""
                                Try
                                    If IsDBNull(drArchiv.Item("Geburtsname")) Then
                                        Geburtsname = ""
                                    Else
                                        Geburtsname = RemoveLineBreaks(drArchiv.Item("Geburtsname"))
                                    End If
                                    Output.Write(Geburtsname & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try

                                ' Column 5, the first of twelve date columns. The others are
                                ' columns 58, 59, 64, 68, 69, 70, 83, 86, 90, 117 and 124, and all
                                ' use the same CDate and Format conversion.
                                Dim Geburtsdatum As String = ""
                                Try
                                    If IsDBNull(drArchiv.Item("Geburtsdatum")) Then
                                        Geburtsdatum = ""
                                    Else
                                        ' CDate accepts a Date as it is and parses a String using
                                        ' the current culture's rules; unparsable text throws
                                        ' InvalidCastException, and the field stays empty. The
                                        ' dots in the custom format are literal, so the result is
                                        ' always day.month.year with leading zeros whatever the
                                        ' culture. For example, 3 March 2001 becomes "03.03.2001".
                                        ' Every date field below uses the same conversion.
                                        Geburtsdatum = Format(CDate(drArchiv.Item("Geburtsdatum")), "dd.MM.yyyy")
                                    End If
                                    ' A converted date is always ten characters long, so this
                                    ' field reads like "24.12.1999~". An empty date leaves just
                                    ' "~".
                                    Output.Write(Geburtsdatum & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try

                                ' Column 6, the last block in the If/Else form before the If Not
                                ' form takes over.
                                Dim Geburtsort As String = ""
                                Try
                                    If IsDBNull(drArchiv.Item("Geburtsort")) Then
                                        Geburtsort = ""
                                    Else
                                        Geburtsort = RemoveLineBreaks(drArchiv.Item("Geburtsort"))
                                    End If
                                    Output.Write(Geburtsort & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try

                                ' Column 7. A null skips the assignment and keeps the preset "",
                                ' while a missing column throws into the Catch. Both routes end in
                                ' the same empty field.
                                Dim Geburtsland As String = ""
                                Try
                                    ' From here on the variable starts as "" and is replaced only
                                    ' for a non-null value. This gives the same output as the
                                    ' If/Else form above.
                                    If Not IsDBNull(drArchiv.Item("Geburtsland")) Then
                                        Geburtsland = RemoveLineBreaks(drArchiv.Item("Geburtsland"))
                                    End If
                                    Output.Write(Geburtsland & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try

                                ' Columns 8 and 9 come from Geschlecht and Anrede. Neither value
                                ' is checked against a list of allowed values, so whatever text
                                ' the table holds is written.
                                Dim Geschlecht As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("Geschlecht")) Then
                                        Geschlecht = RemoveLineBreaks(drArchiv.Item("Geschlecht"))
                                    End If
                                    Output.Write(Geschlecht & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try

                                Dim Anrede As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("Anrede")) Then
                                        Anrede = RemoveLineBreaks(drArchiv.Item("Anrede"))
                                    End If
                                    Output.Write(Anrede & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try

                                ' Columns 10 to 16 are taken from PLZ, Wohnort, LandWohnort,
                                ' BlandWohnOrt, KreisWohnort, Bundland and Strasse, in that order.
                                ' Moving one of these blocks reorders the address columns for any
                                ' reader of the file.
                                Dim PLZ As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("PLZ")) Then
                                        PLZ = RemoveLineBreaks(drArchiv.Item("PLZ"))
                                    End If
                                    ' The postal code is written as the text produced for it, with
                                    ' no padding or length check, so its width in the file can
                                    ' vary from row to row.
                                    Output.Write(PLZ & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try

                                Dim Wohnort As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("Wohnort")) Then
                                        Wohnort = RemoveLineBreaks(drArchiv.Item("Wohnort"))
                                    End If
                                    ' Column 11 ends here. Every field so far is followed by
                                    ' exactly one "~", so the line now holds 11 separators
                                    ' whatever the values were.
                                    Output.Write(Wohnort & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try

                                Dim LandWohnort As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("LandWohnort")) Then
                                        LandWohnort = RemoveLineBreaks(drArchiv.Item("LandWohnort"))
                                    End If
                                    Output.Write(LandWohnort & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try

                                Dim BlandWohnOrt As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("BlandWohnOrt")) Then
                                        BlandWohnOrt = RemoveLineBreaks(drArchiv.Item("BlandWohnOrt"))
                                    End If
                                    ' Column 13. Blocks 12 to 14 each read one column, so a table
                                    ' that has LandWohnort but lacks BlandWohnOrt still fills
                                    ' column 12 and leaves only column 13 empty.
                                    Output.Write(BlandWohnOrt & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try

                                Dim KreisWohnort As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("KreisWohnort")) Then
                                        KreisWohnort = RemoveLineBreaks(drArchiv.Item("KreisWohnort"))
                                    End If
                                    Output.Write(KreisWohnort & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try

                                Dim Bundland As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("Bundland")) Then
                                        Bundland = RemoveLineBreaks(drArchiv.Item("Bundland"))
                                    End If
                                    ' Column 15 written; 15 separators are now on the line.
                                    Output.Write(Bundland & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try

                                Dim Strasse As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("Strasse")) Then
                                        Strasse = RemoveLineBreaks(drArchiv.Item("Strasse"))
                                    End If
                                    ' Column 16, the last of the address columns.
                                    Output.Write(Strasse & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try

                                ' Columns 17 and 18 come from Telefon and Telefax. They are copied
                                ' as text with no check of their format.
                                Dim Telefon As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("Telefon")) Then
                                        Telefon = RemoveLineBreaks(drArchiv.Item("Telefon"))
                                    End If
                                    Output.Write(Telefon & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try

                                Dim Telefax As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("Telefax")) Then
                                        Telefax = RemoveLineBreaks(drArchiv.Item("Telefax"))
                                    End If
                                    Output.Write(Telefax & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try


                                ' Column 19.
                                Dim SchuelerStatus As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("SchuelerStatus")) Then
                                        SchuelerStatus = RemoveLineBreaks(drArchiv.Item("SchuelerStatus"))
                                    End If
                                    Output.Write(SchuelerStatus & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try

                                ' Columns 20 to 22 come from Familienstand, KonfessKnz and
                                ' Muttersprache.
                                Dim Familienstand As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("Familienstand")) Then
                                        Familienstand = RemoveLineBreaks(drArchiv.Item("Familienstand"))
                                    End If
                                    Output.Write(Familienstand & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try

                                Dim KonfessKnz As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("KonfessKnz")) Then
                                        KonfessKnz = RemoveLineBreaks(drArchiv.Item("KonfessKnz"))
                                    End If
                                    Output.Write(KonfessKnz & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try

                                Dim Muttersprache As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("Muttersprache")) Then
                                        Muttersprache = RemoveLineBreaks(drArchiv.Item("Muttersprache"))
                                    End If
                                    Output.Write(Muttersprache & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try

                                ' Column 23 is TelefaxBezPers. It sits among the pupil's own
                                ' columns, apart from the other BezPers columns, which start at
                                ' column 34.
                                Dim TelefaxBezPers As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("TelefaxBezPers")) Then
                                        TelefaxBezPers = RemoveLineBreaks(drArchiv.Item("TelefaxBezPers"))
                                    End If
                                    Output.Write(TelefaxBezPers & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try

                                ' Column 24.
                                Dim NationKZ As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("NationKZ")) Then
                                        NationKZ = RemoveLineBreaks(drArchiv.Item("NationKZ"))
                                    End If
                                    Output.Write(NationKZ & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try

                                ' Column 25. The source column is looked up by the string
                                ' "ABZeitVerkuerzg", not by the variable name. A DataRow lookup by
                                ' name falls back to a case-insensitive match, so a difference in
                                ' capitals alone does not empty the field.
                                Dim Abzeitverkuerzg As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("ABZeitVerkuerzg")) Then
                                        Abzeitverkuerzg = RemoveLineBreaks(drArchiv.Item("ABZeitVerkuerzg"))
                                    End If
                                    Output.Write(Abzeitverkuerzg & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try

                                ' Columns 26 to 29 read AsylbewerberJN, AussiedlerJN, BafoegJN and
                                ' BehinderungJN. Each value is written as stored, with no mapping
                                ' of its content.
                                Dim AsylbewerberJN As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("AsylbewerberJN")) Then
                                        AsylbewerberJN = RemoveLineBreaks(drArchiv.Item("AsylbewerberJN"))
                                    End If
                                    Output.Write(AsylbewerberJN & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try

                                ' Only the lookup string "AussiedlerJN" decides the source column;
                                ' the differently capitalised variable name has no effect on it.
                                Dim AussiedlerJn As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("AussiedlerJN")) Then
                                        AussiedlerJn = RemoveLineBreaks(drArchiv.Item("AussiedlerJN"))
                                    End If
                                    Output.Write(AussiedlerJn & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try

                                Dim BafoegJn As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("BafoegJN")) Then
                                        BafoegJn = RemoveLineBreaks(drArchiv.Item("BafoegJN"))
                                    End If
                                    Output.Write(BafoegJn & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try

                                Dim BehinderungJn As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("BehinderungJN")) Then
                                        BehinderungJn = RemoveLineBreaks(drArchiv.Item("BehinderungJN"))
                                    End If
                                    Output.Write(BehinderungJn & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try

                                ' Column 30.
                                Dim ArtBehinderung As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("ArtBehinderung")) Then
                                        ArtBehinderung = RemoveLineBreaks(drArchiv.Item("ArtBehinderung"))
                                    End If
                                    Output.Write(ArtBehinderung & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try

                                ' Columns 31 and 32 come from GastschuelerJN and UmschuelerJN.
                                Dim GastschuelerJn As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("GastschuelerJN")) Then
                                        GastschuelerJn = RemoveLineBreaks(drArchiv.Item("GastschuelerJN"))
                                    End If
                                    Output.Write(GastschuelerJn & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try

                                Dim UmschuelerJn As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("UmschuelerJN")) Then
                                        UmschuelerJn = RemoveLineBreaks(drArchiv.Item("UmschuelerJN"))
                                    End If
                                    Output.Write(UmschuelerJn & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try

                                ' Column 33, the last column before the first block of BezPers
                                ' columns.
                                Dim PflichtFreiwill As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("PflichtFreiwill")) Then
                                        PflichtFreiwill = RemoveLineBreaks(drArchiv.Item("PflichtFreiwill"))
                                    End If
                                    Output.Write(PflichtFreiwill & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try

                                ' Columns 34 to 43 come from GeschlBezPers, TitelBezPers,
                                ' StatusBezPers, NameBezPers, VNameBezPers, MobilTelBezPers,
                                ' StrasseBezPers, PlzBezPers, OrtBezPers and BemerkBezPers, in
                                ' that order.
                                Dim GeschlBezPers As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("GeschlBezPers")) Then
                                        GeschlBezPers = RemoveLineBreaks(drArchiv.Item("GeschlBezPers"))
                                    End If
                                    Output.Write(GeschlBezPers & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try

                                ' Column 35. At the same offset in the second block, column 93,
                                ' AnredeBezPers2 is written instead of a title.
                                Dim TitelBezPers As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("TitelBezPers")) Then
                                        TitelBezPers = RemoveLineBreaks(drArchiv.Item("TitelBezPers"))
                                    End If
                                    Output.Write(TitelBezPers & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try


                                ' Column 36.
                                Dim StatusBezPers As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("StatusBezPers")) Then
                                        StatusBezPers = RemoveLineBreaks(drArchiv.Item("StatusBezPers"))
                                    End If
                                    Output.Write(StatusBezPers & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try


                                ' Column 37.
                                Dim NameBezPers As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("NameBezPers")) Then
                                        NameBezPers = RemoveLineBreaks(drArchiv.Item("NameBezPers"))
                                    End If
                                    ' After this write the line holds 37 separators, 93 still to
                                    ' come.
                                    Output.Write(NameBezPers & "~")

                                Catch ex As Exception
                                    Output.Write("~")
                                End Try

                                ' Column 38.
                                Dim VNameBezPers As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("VNameBezPers")) Then
                                        VNameBezPers = RemoveLineBreaks(drArchiv.Item("VNameBezPers"))
                                    End If
                                    Output.Write(VNameBezPers & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try

                                ' Column 39. In the second block the mobile number does not keep
                                ' this offset; it is written at column 100.
                                Dim MobilTelBezPers As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("MobilTelBezPers")) Then
                                        MobilTelBezPers = RemoveLineBreaks(drArchiv.Item("MobilTelBezPers"))
                                    End If
                                    Output.Write(MobilTelBezPers & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try

                                ' Columns 40 to 42 come from StrasseBezPers, PlzBezPers and
                                ' OrtBezPers. The second block writes the same three fields at
                                ' columns 97 to 99.
                                Dim StrasseBezPers As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("StrasseBezPers")) Then
                                        StrasseBezPers = RemoveLineBreaks(drArchiv.Item("StrasseBezPers"))
                                    End If
                                    Output.Write(StrasseBezPers & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try

                                Dim PlzBezPers As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("PlzBezPers")) Then
                                        PlzBezPers = RemoveLineBreaks(drArchiv.Item("PlzBezPers"))
                                    End If
                                    Output.Write(PlzBezPers & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try

                                Dim OrtBezPers As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("OrtBezPers")) Then
                                        OrtBezPers = RemoveLineBreaks(drArchiv.Item("OrtBezPers"))
                                    End If
                                    Output.Write(OrtBezPers & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try

                                ' Column 43, the last of the first BezPers block. The matching
                                ' position in the second block, column 101, holds TelefonBezPers2
                                ' instead.
                                Dim BemerkBezPers As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("BemerkBezPers")) Then
                                        BemerkBezPers = RemoveLineBreaks(drArchiv.Item("BemerkBezPers"))
                                    End If
                                    Output.Write(BemerkBezPers & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try


                                ' Columns 44 to 49 come from KlassenKZ, KLLehrerKZ,
                                ' EintrittKlasse, KlassenGruppe, SchulArtKZ and VzTzBlock.
                                Dim KlassenKZ As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("KlassenKZ")) Then
                                        KlassenKZ = RemoveLineBreaks(drArchiv.Item("KlassenKZ"))
                                    End If
                                    Output.Write(KlassenKZ & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try


                                Dim KLLehrerKZ As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("KLLehrerKZ")) Then
                                        KLLehrerKZ = RemoveLineBreaks(drArchiv.Item("KLLehrerKZ"))
                                    End If
                                    Output.Write(KLLehrerKZ & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try


                                ' Column 46 is read through RemoveLineBreaks like the text
                                ' columns, not through CDate, so it is not reformatted as a date.
                                Dim EintrittKlasse As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("EintrittKlasse")) Then
                                        EintrittKlasse = RemoveLineBreaks(drArchiv.Item("EintrittKlasse"))
                                    End If
                                    Output.Write(EintrittKlasse & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try


                                Dim KlassenGruppe As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("KlassenGruppe")) Then
                                        KlassenGruppe = RemoveLineBreaks(drArchiv.Item("KlassenGruppe"))
                                    End If
                                    Output.Write(KlassenGruppe & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try


                                Dim SchulArtKZ As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("SchulArtKZ")) Then
                                        SchulArtKZ = RemoveLineBreaks(drArchiv.Item("SchulArtKZ"))
                                    End If
                                    Output.Write(SchulArtKZ & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try


                                ' Column 49.
                                Dim VzTzBlock As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("VzTzBlock")) Then
                                        VzTzBlock = RemoveLineBreaks(drArchiv.Item("VzTzBlock"))
                                    End If
                                    Output.Write(VzTzBlock & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try

                                Dim Jahrgang As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("Jahrgang")) Then
                                        Jahrgang = RemoveLineBreaks(drArchiv.Item("Jahrgang"))
                                    End If
                                    ' Column 50 written; 50 separators are on the line and 80
                                    ' still to come.
                                    Output.Write(Jahrgang & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try

                                ' Columns 51 and 52 come from Sprache1 and Sprache2. Sprache3 is
                                ' not written next to them but at column 91.
                                Dim Sprache1 As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("Sprache1")) Then
                                        Sprache1 = RemoveLineBreaks(drArchiv.Item("Sprache1"))
                                    End If
                                    Output.Write(Sprache1 & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try

                                Dim Sprache2 As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("Sprache2")) Then
                                        Sprache2 = RemoveLineBreaks(drArchiv.Item("Sprache2"))
                                    End If
                                    Output.Write(Sprache2 & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try

                                ' Columns 53 to 56 come from AnzahlVersStd, VersStdkrank,
                                ' VersStduentsch and VersStdSonst. Each is copied as text, so no
                                ' sum or check across the four is made.
                                Dim AnzahlVersStd As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("AnzahlVersStd")) Then
                                        AnzahlVersStd = RemoveLineBreaks(drArchiv.Item("AnzahlVersStd"))
                                    End If
                                    Output.Write(AnzahlVersStd & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try


                                Dim VersStdkrank As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("VersStdkrank")) Then
                                        VersStdkrank = RemoveLineBreaks(drArchiv.Item("VersStdkrank"))
                                    End If
                                    Output.Write(VersStdkrank & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try

                                Dim VersStduentsch As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("VersStduentsch")) Then
                                        VersStduentsch = RemoveLineBreaks(drArchiv.Item("VersStduentsch"))
                                    End If
                                    Output.Write(VersStduentsch & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try

                                Dim VersStdSonst As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("VersStdSonst")) Then
                                        VersStdSonst = RemoveLineBreaks(drArchiv.Item("VersStdSonst"))
                                    End If
                                    Output.Write(VersStdSonst & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try

                                ' Column 57.
                                Dim Schwerpunkt As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("Schwerpunkt")) Then
                                        Schwerpunkt = RemoveLineBreaks(drArchiv.Item("Schwerpunkt"))
                                    End If
                                    Output.Write(Schwerpunkt & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try


                                ' Columns 58 and 59 are two dates in a row, AnlageDatum and
                                ' DatumEinschul. Each has its own Try, so an unparsable
                                ' AnlageDatum does not empty DatumEinschul.
                                Dim AnlageDatum As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("AnlageDatum")) Then
                                        ' Same date handling as Geburtsdatum: dd.MM.yyyy with
                                        ' literal dots, empty when null, missing or unparsable.
                                        AnlageDatum = Format(CDate(drArchiv.Item("AnlageDatum")), "dd.MM.yyyy")
                                    End If
                                    Output.Write(AnlageDatum & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try

                                Dim DatumEinschul As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("DatumEinschul")) Then
                                        ' Same date handling as Geburtsdatum: dd.MM.yyyy, empty
                                        ' when null, missing or unparsable.
                                        DatumEinschul = Format(CDate(drArchiv.Item("DatumEinschul")), "dd.MM.yyyy")
                                    End If
                                    ' With both dates present this row now continues like
                                    ' "01.08.2015~12.09.2009~". With the first one unparsable it
                                    ' continues "~12.09.2009~".
                                    Output.Write(DatumEinschul & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try


                                ' Column 60.
                                Dim Vorbildung As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("Vorbildung")) Then
                                        Vorbildung = RemoveLineBreaks(drArchiv.Item("Vorbildung"))
                                    End If
                                    Output.Write(Vorbildung & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try

                                ' Column 61 is read by the string "USCHULID". As with column 25,
                                ' only this string picks the source column.
                                Dim USchulId As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("USCHULID")) Then
                                        USchulId = RemoveLineBreaks(drArchiv.Item("USCHULID"))
                                    End If
                                    Output.Write(USchulId & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try

                                ' Columns 62 and 63 come from AngBildAbschlus and EntlassAusSchul.
                                Dim AngBildAbschlus As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("AngBildAbschlus")) Then
                                        AngBildAbschlus = RemoveLineBreaks(drArchiv.Item("AngBildAbschlus"))
                                    End If
                                    Output.Write(AngBildAbschlus & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try


                                Dim EntlassAusSchul As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("EntlassAusSchul")) Then
                                        EntlassAusSchul = RemoveLineBreaks(drArchiv.Item("EntlassAusSchul"))
                                    End If
                                    Output.Write(EntlassAusSchul & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try


                                ' Column 64, a date read by the string "PruefungsDatum".
                                Dim Pruefungsdatum As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("PruefungsDatum")) Then
                                        ' Same date handling as Geburtsdatum: dd.MM.yyyy, empty
                                        ' when null, missing or unparsable.
                                        Pruefungsdatum = Format(CDate(drArchiv.Item("PruefungsDatum")), "dd.MM.yyyy")
                                    End If
                                    Output.Write(Pruefungsdatum & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try


                                ' Columns 65 to 67 come from PruefungsNote, PruefungsPunkte and
                                ' PruefBestandJN. Unlike column 64, none of them goes through
                                ' CDate.
                                Dim PruefungsNote As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("PruefungsNote")) Then
                                        PruefungsNote = RemoveLineBreaks(drArchiv.Item("PruefungsNote"))
                                    End If
                                    Output.Write(PruefungsNote & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try


                                Dim PruefungsPunkte As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("PruefungsPunkte")) Then
                                        PruefungsPunkte = RemoveLineBreaks(drArchiv.Item("PruefungsPunkte"))
                                    End If
                                    Output.Write(PruefungsPunkte & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try


                                Dim PruefBestandJN As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("PruefBestandJN")) Then
                                        PruefBestandJN = RemoveLineBreaks(drArchiv.Item("PruefBestandJN"))
                                    End If
                                    Output.Write(PruefBestandJN & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try


                                ' Columns 68 to 70 are three dates in a row: BeginnAusbild,
                                ' EndeAusbild and VertragsBeginn. A row with an unparsable start
                                ' date can still carry a valid end date, since each date has its
                                ' own Try.
                                Dim Beginnausbild As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("BeginnAusbild")) Then
                                        ' Same date handling as Geburtsdatum: dd.MM.yyyy, empty
                                        ' when null, missing or unparsable.
                                        Beginnausbild = Format(CDate(drArchiv.Item("BeginnAusbild")), "dd.MM.yyyy")
                                    End If
                                    Output.Write(Beginnausbild & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try


                                Dim EndeAusbild As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("EndeAusbild")) Then
                                        ' Same date handling as Geburtsdatum: dd.MM.yyyy, empty
                                        ' when null, missing or unparsable.
                                        EndeAusbild = Format(CDate(drArchiv.Item("EndeAusbild")), "dd.MM.yyyy")
                                    End If
                                    Output.Write(EndeAusbild & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try


                                Dim VertragsBeginn As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("VertragsBeginn")) Then
                                        ' Same date handling as Geburtsdatum: dd.MM.yyyy, empty
                                        ' when null, missing or unparsable.
                                        VertragsBeginn = Format(CDate(drArchiv.Item("VertragsBeginn")), "dd.MM.yyyy")
                                    End If
                                    Output.Write(VertragsBeginn & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try


                                ' Column 71.
                                Dim VorVertragJN As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("VorVertragJN")) Then
                                        VorVertragJN = RemoveLineBreaks(drArchiv.Item("VorVertragJN"))
                                    End If
                                    Output.Write(VorVertragJN & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try


                                ' Columns 72 to 75 come from FirmaId, BerufsNr, BerufsBezeichng
                                ' and IHK_KAMMER.
                                Dim FirmaId As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("FirmaId")) Then
                                        FirmaId = RemoveLineBreaks(drArchiv.Item("FirmaId"))
                                    End If
                                    Output.Write(FirmaId & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try


                                Dim BerufsNr As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("BerufsNr")) Then
                                        BerufsNr = RemoveLineBreaks(drArchiv.Item("BerufsNr"))
                                    End If
                                    Output.Write(BerufsNr & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try

                                Dim BerufsBezeichng As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("BerufsBezeichng")) Then
                                        BerufsBezeichng = RemoveLineBreaks(drArchiv.Item("BerufsBezeichng"))
                                    End If
                                    Output.Write(BerufsBezeichng & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try


                                Dim IHK_KAMMER As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("IHK_KAMMER")) Then
                                        IHK_KAMMER = RemoveLineBreaks(drArchiv.Item("IHK_KAMMER"))
                                    End If
                                    Output.Write(IHK_KAMMER & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try


                                ' Columns 76 to 82 come from NationBez, KonfessBez, VorbildBez,
                                ' UGSchulName, AngBildBez, ErreichtBildBez and Betrieb.
                                Dim NationBez As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("NationBez")) Then
                                        NationBez = RemoveLineBreaks(drArchiv.Item("NationBez"))
                                    End If
                                    Output.Write(NationBez & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try


                                Dim KonfessBez As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("KonfessBez")) Then
                                        KonfessBez = RemoveLineBreaks(drArchiv.Item("KonfessBez"))
                                    End If
                                    Output.Write(KonfessBez & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try


                                Dim VorbildBez As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("VorbildBez")) Then
                                        VorbildBez = RemoveLineBreaks(drArchiv.Item("VorbildBez"))
                                    End If
                                    Output.Write(VorbildBez & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try


                                Dim UGSchulName As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("UGSchulName")) Then
                                        UGSchulName = RemoveLineBreaks(drArchiv.Item("UGSchulName"))
                                    End If
                                    Output.Write(UGSchulName & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try


                                Dim AngBildBez As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("AngBildBez")) Then
                                        AngBildBez = RemoveLineBreaks(drArchiv.Item("AngBildBez"))
                                    End If
                                    Output.Write(AngBildBez & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try


                                Dim ErreichtBildBez As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("ErreichtBildBez")) Then
                                        ErreichtBildBez = RemoveLineBreaks(drArchiv.Item("ErreichtBildBez"))
                                    End If
                                    Output.Write(ErreichtBildBez & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try


                                Dim Betrieb As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("Betrieb")) Then
                                        Betrieb = RemoveLineBreaks(drArchiv.Item("Betrieb"))
                                    End If
                                    Output.Write(Betrieb & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try


                                ' Column 83, a date read by the string "ArchivDatum".
                                Dim ArchivDatum As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("ArchivDatum")) Then
                                        ' Same date handling as Geburtsdatum: dd.MM.yyyy, empty
                                        ' when null, missing or unparsable.
                                        ArchivDatum = Format(CDate(drArchiv.Item("ArchivDatum")), "dd.MM.yyyy")
                                    End If
                                    Output.Write(ArchivDatum & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try


                                ' Columns 84 and 85 come from ErrBildAbschlus and TeilnAmReligUnt.
                                Dim ErrBildAbschlus As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("ErrBildAbschlus")) Then
                                        ErrBildAbschlus = RemoveLineBreaks(drArchiv.Item("ErrBildAbschlus"))
                                    End If
                                    Output.Write(ErrBildAbschlus & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try


                                Dim TeilnAmReligUnt As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("TeilnAmReligUnt")) Then
                                        TeilnAmReligUnt = RemoveLineBreaks(drArchiv.Item("TeilnAmReligUnt"))
                                    End If
                                    Output.Write(TeilnAmReligUnt & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try


                                ' Column 86, a date. It is converted on its own, so it does not
                                ' depend on column 85.
                                Dim DatumRelAbmeld As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("DatumRelAbmeld")) Then
                                        ' Same date handling as Geburtsdatum: dd.MM.yyyy, empty
                                        ' when null, missing or unparsable.
                                        DatumRelAbmeld = Format(CDate(drArchiv.Item("DatumRelAbmeld")), "dd.MM.yyyy")
                                    End If
                                    Output.Write(DatumRelAbmeld & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try


                                ' Columns 87 and 88 come from BerufsArt and Berufsfeld.
                                Dim Berufsart As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("BerufsArt")) Then
                                        Berufsart = RemoveLineBreaks(drArchiv.Item("BerufsArt"))
                                    End If
                                    Output.Write(Berufsart & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try


                                Dim Berufsfeld As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("Berufsfeld")) Then
                                        Berufsfeld = RemoveLineBreaks(drArchiv.Item("Berufsfeld"))
                                    End If
                                    Output.Write(Berufsfeld & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try


                                ' Column 89.
                                Dim TeilnReligionIn As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("TeilnReligionIn")) Then
                                        TeilnReligionIn = RemoveLineBreaks(drArchiv.Item("TeilnReligionIn"))
                                    End If
                                    Output.Write(TeilnReligionIn & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try

                                ' Column 90, a date.
                                Dim DatUeberwAn As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("DatUeberwAn")) Then
                                        ' Same date handling as Geburtsdatum: dd.MM.yyyy, empty
                                        ' when null, missing or unparsable.
                                        DatUeberwAn = Format(CDate(drArchiv.Item("DatUeberwAn")), "dd.MM.yyyy")
                                    End If
                                    Output.Write(DatUeberwAn & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try


                                ' Column 91 is Sprache3, well apart from Sprache1 and Sprache2 at
                                ' columns 51 and 52.
                                Dim Sprache3 As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("Sprache3")) Then
                                        Sprache3 = RemoveLineBreaks(drArchiv.Item("Sprache3"))
                                    End If
                                    Output.Write(Sprache3 & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try


                                ' Columns 92 to 101 come from GeschlBezPers2, AnredeBezPers2,
                                ' StatusBezPers2, NameBezPers2, VNameBezPers2, StrasseBezPers2,
                                ' PlzBezPers2, OrtBezPers2, MobilTelBezP2 and TelefonBezPers2.
                                ' Their order differs from columns 34 to 43, so a reader cannot
                                ' use the same offsets for both blocks.
                                Dim GeschlBezPers2 As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("GeschlBezPers2")) Then
                                        GeschlBezPers2 = RemoveLineBreaks(drArchiv.Item("GeschlBezPers2"))
                                    End If
                                    Output.Write(GeschlBezPers2 & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try


                                ' Column 93.
                                Dim AnredeBezPers2 As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("AnredeBezPers2")) Then
                                        AnredeBezPers2 = RemoveLineBreaks(drArchiv.Item("AnredeBezPers2"))
                                    End If
                                    Output.Write(AnredeBezPers2 & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try


                                Dim StatusBezPers2 As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("StatusBezPers2")) Then
                                        StatusBezPers2 = RemoveLineBreaks(drArchiv.Item("StatusBezPers2"))
                                    End If
                                    Output.Write(StatusBezPers2 & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try


                                ' Columns 95 and 96 match columns 37 and 38 of the first block,
                                ' with 58 columns between them.
                                Dim NameBezPers2 As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("NameBezPers2")) Then
                                        NameBezPers2 = RemoveLineBreaks(drArchiv.Item("NameBezPers2"))
                                    End If
                                    Output.Write(NameBezPers2 & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try


                                Dim VNameBezPers2 As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("VNameBezPers2")) Then
                                        VNameBezPers2 = RemoveLineBreaks(drArchiv.Item("VNameBezPers2"))
                                    End If
                                    Output.Write(VNameBezPers2 & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try


                                Dim StrasseBezPers2 As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("StrasseBezPers2")) Then
                                        StrasseBezPers2 = RemoveLineBreaks(drArchiv.Item("StrasseBezPers2"))
                                    End If
                                    Output.Write(StrasseBezPers2 & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try


                                Dim PlzBezPers2 As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("PlzBezPers2")) Then
                                        PlzBezPers2 = RemoveLineBreaks(drArchiv.Item("PlzBezPers2"))
                                    End If
                                    Output.Write(PlzBezPers2 & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try


                                Dim OrtBezPers2 As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("OrtBezPers2")) Then
                                        OrtBezPers2 = RemoveLineBreaks(drArchiv.Item("OrtBezPers2"))
                                    End If
                                    Output.Write(OrtBezPers2 & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try


                                ' Column 100 is read by the string "MobilTelBezP2", which differs
                                ' from the naming of its neighbours. The lookup must match the
                                ' source column name or the field stays empty.
                                Dim MobilTelBezP2 As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("MobilTelBezP2")) Then
                                        MobilTelBezP2 = RemoveLineBreaks(drArchiv.Item("MobilTelBezP2"))
                                    End If
                                    Output.Write(MobilTelBezP2 & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try


                                ' Column 101, the last of the second block.
                                Dim TelefonBezPers2 As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("TelefonBezPers2")) Then
                                        TelefonBezPers2 = RemoveLineBreaks(drArchiv.Item("TelefonBezPers2"))
                                    End If
                                    Output.Write(TelefonBezPers2 & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try

                                ' Columns 102 and 103 come from ZugKZ and Sprachenfolge.
                                Dim ZugKZ As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("ZugKZ")) Then
                                        ZugKZ = RemoveLineBreaks(drArchiv.Item("ZugKZ"))
                                    End If
                                    Output.Write(ZugKZ & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try

                                Dim Sprachenfolge As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("Sprachenfolge")) Then
                                        Sprachenfolge = RemoveLineBreaks(drArchiv.Item("Sprachenfolge"))
                                    End If
                                    Output.Write(Sprachenfolge & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try


                                ' Columns 104 to 108 come from NoteDeutsch, NoteMath,
                                ' NoteEnglisch, DurchHauptfach and GesamtDurchschn. No average is
                                ' computed here; each value is copied as stored.
                                Dim noteDeutsch As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("NoteDeutsch")) Then
                                        noteDeutsch = RemoveLineBreaks(drArchiv.Item("NoteDeutsch"))
                                    End If
                                    Output.Write(noteDeutsch & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try

                                Dim NoteMath As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("NoteMath")) Then
                                        NoteMath = RemoveLineBreaks(drArchiv.Item("NoteMath"))
                                    End If
                                    Output.Write(NoteMath & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try


                                Dim NoteEnglisch As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("NoteEnglisch")) Then
                                        NoteEnglisch = RemoveLineBreaks(drArchiv.Item("NoteEnglisch"))
                                    End If
                                    Output.Write(NoteEnglisch & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try

                                Dim DurchHauptfach As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("DurchHauptfach")) Then
                                        DurchHauptfach = RemoveLineBreaks(drArchiv.Item("DurchHauptfach"))
                                    End If
                                    Output.Write(DurchHauptfach & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try


                                Dim GesamtDurchschn As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("GesamtDurchschn")) Then
                                        GesamtDurchschn = RemoveLineBreaks(drArchiv.Item("GesamtDurchschn"))
                                    End If
                                    Output.Write(GesamtDurchschn & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try


                                ' Column 109.
                                Dim GymTyp As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("GymTyp")) Then
                                        GymTyp = RemoveLineBreaks(drArchiv.Item("GymTyp"))
                                    End If
                                    Output.Write(GymTyp & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try


                                ' Columns 110 to 113 come from Latinum, LatinumNote, NoteFranz and
                                ' Graecum.
                                Dim Latinum As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("Latinum")) Then
                                        Latinum = RemoveLineBreaks(drArchiv.Item("Latinum"))
                                    End If
                                    Output.Write(Latinum & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try


                                Dim LatinumNote As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("LatinumNote")) Then
                                        LatinumNote = RemoveLineBreaks(drArchiv.Item("LatinumNote"))
                                    End If
                                    Output.Write(LatinumNote & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try


                                ' Column 112 is read by "NoteFranz". It is not grouped with the
                                ' other Note columns at 104 to 106.
                                Dim noteFranz As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("NoteFranz")) Then
                                        noteFranz = RemoveLineBreaks(drArchiv.Item("NoteFranz"))
                                    End If
                                    Output.Write(noteFranz & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try


                                Dim Graecum As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("Graecum")) Then
                                        Graecum = RemoveLineBreaks(drArchiv.Item("Graecum"))
                                    End If
                                    Output.Write(Graecum & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try


                                ' Columns 114 to 116 come from GsEmpfehlungJN, GemBildEmpfJN and
                                ' PruefBescheidJN.
                                Dim GsEmpfehlungJN As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("GsEmpfehlungJN")) Then
                                        GsEmpfehlungJN = RemoveLineBreaks(drArchiv.Item("GsEmpfehlungJN"))
                                    End If
                                    Output.Write(GsEmpfehlungJN & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try


                                Dim GemBildEmpfJN As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("GemBildEmpfJN")) Then
                                        GemBildEmpfJN = RemoveLineBreaks(drArchiv.Item("GemBildEmpfJN"))
                                    End If
                                    Output.Write(GemBildEmpfJN & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try



                                Dim PruefBescheidJN As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("PruefBescheidJN")) Then
                                        PruefBescheidJN = RemoveLineBreaks(drArchiv.Item("PruefBescheidJN"))
                                    End If
                                    Output.Write(PruefBescheidJN & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try


                                ' Column 117, a date.
                                Dim EintrittGrundAm As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("EintrittGrundAm")) Then
                                        ' Same date handling as Geburtsdatum: dd.MM.yyyy, empty
                                        ' when null, missing or unparsable.
                                        EintrittGrundAm = Format(CDate(drArchiv.Item("EintrittGrundAm")), "dd.MM.yyyy")
                                    End If
                                    Output.Write(EintrittGrundAm & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try

                                ' Column 118.
                                Dim LetzteKlasseGS As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("LetzteKlasseGS")) Then
                                        LetzteKlasseGS = RemoveLineBreaks(drArchiv.Item("LetzteKlasseGS"))
                                    End If
                                    Output.Write(LetzteKlasseGS & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try


                                ' Columns 119 and 120 come from Gym8JN and Gym9JN. They are
                                ' written independently, so nothing here stops a row from carrying
                                ' values in both.
                                Dim Gym8JN As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("Gym8JN")) Then
                                        Gym8JN = RemoveLineBreaks(drArchiv.Item("Gym8JN"))
                                    End If
                                    Output.Write(Gym8JN & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try


                                Dim Gym9JN As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("Gym9JN")) Then
                                        Gym9JN = RemoveLineBreaks(drArchiv.Item("Gym9JN"))
                                    End If
                                    Output.Write(Gym9JN & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try

                                ' Columns 121 to 123 come from BilingualerZug, SchulForm and
                                ' RealschuleJN.
                                Dim BilingualerZug As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("BilingualerZug")) Then
                                        BilingualerZug = RemoveLineBreaks(drArchiv.Item("BilingualerZug"))
                                    End If
                                    Output.Write(BilingualerZug & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try


                                Dim SchulForm As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("SchulForm")) Then
                                        SchulForm = RemoveLineBreaks(drArchiv.Item("SchulForm"))
                                    End If
                                    Output.Write(SchulForm & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try


                                Dim RealschuleJN As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("RealschuleJN")) Then
                                        RealschuleJN = RemoveLineBreaks(drArchiv.Item("RealschuleJN"))
                                    End If
                                    Output.Write(RealschuleJN & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try


                                ' Column 124, the last of the twelve date columns.
                                Dim EinwanderDatum As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("EinwanderDatum")) Then
                                        ' Same date handling as Geburtsdatum: dd.MM.yyyy, empty
                                        ' when null, missing or unparsable.
                                        EinwanderDatum = Format(CDate(drArchiv.Item("EinwanderDatum")), "dd.MM.yyyy")
                                    End If
                                    Output.Write(EinwanderDatum & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try

                                ' Columns 125 to 129 come from Schulpflicht, BetreuungsArt,
                                ' BetreuungsUmf, Herkunftsart and BenoetigtSonPU.
                                Dim Schulpflicht As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("Schulpflicht")) Then
                                        Schulpflicht = RemoveLineBreaks(drArchiv.Item("Schulpflicht"))
                                    End If
                                    Output.Write(Schulpflicht & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try


                                Dim Betreuungsart As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("BetreuungsArt")) Then
                                        Betreuungsart = RemoveLineBreaks(drArchiv.Item("BetreuungsArt"))
                                    End If
                                    Output.Write(Betreuungsart & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try


                                Dim Betreuungsumf As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("BetreuungsUmf")) Then
                                        Betreuungsumf = RemoveLineBreaks(drArchiv.Item("BetreuungsUmf"))
                                    End If
                                    Output.Write(Betreuungsumf & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try


                                Dim Herkunftsart As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("Herkunftsart")) Then
                                        Herkunftsart = RemoveLineBreaks(drArchiv.Item("Herkunftsart"))
                                    End If
                                    Output.Write(Herkunftsart & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try

                                ' Column 129 is read by the string "BenoetigtSonPU". After this
                                ' write the line holds 129 separators.
                                Dim Benoetigtsonpu As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("BenoetigtSonPU")) Then
                                        Benoetigtsonpu = RemoveLineBreaks(drArchiv.Item("BenoetigtSonPU"))
                                    End If
                                    Output.Write(Benoetigtsonpu & "~")
                                Catch ex As Exception
                                    Output.Write("~")
                                End Try


                                ' Column 130, the last field. Its separator brings the line to 130
                                ' tildes before the line break.
                                Dim HatSonderPU As String = ""
                                Try
                                    If Not IsDBNull(drArchiv.Item("HatSonderPU")) Then
                                        HatSonderPU = RemoveLineBreaks(drArchiv.Item("HatSonderPU"))
                                    End If
                                    ' The only place a line is ended. Both this line and its Catch
                                    ' use WriteLine, so a failure in the last field still ends the
                                    ' line and the next row starts on a line of its own. The
                                    ' trailing "~" stays before the line break. WriteLine appends
                                    ' the writer's NewLine, which defaults to Environment.NewLine
                                    ' (CR LF on Windows).
                                    Output.WriteLine(HatSonderPU & "~")
                                Catch ex As Exception
                                    ' Same line terminator as above, with an empty last field.
                                    Output.WriteLine("~")
                                End Try

                            Catch ex As Exception

                            End Try

                            ' Starts at 1, so after N rows it holds N + 1; a full export of 5 rows
                            ' leaves it at 6.
                            NDaten = NDaten + 1
                        Next drArchiv
                        ' Reported once the loop has finished, even when single fields fell back
                        ' to empty values. Those fallbacks leave no trace in the list.
                        Me.lbxInfo.Items.Add("*****Der Export des Schüler-Archivs wurde erfolgreich abgeschlossen*****")
                        ' Reached only when the loop has visited every row. The cancel path has
                        ' already left through Exit Sub.
                        Me.lbxInfo.SetSelected(Me.lbxInfo.Items.Count - 1, True)
                    Else
                        ' Shown when the table is present but has no rows. SARCHIV.txt then still
                        ' exists, holding only what WriteDefArchiv wrote.
                        MessageBox.Show("Es sind keine Schüler-Archiv-Daten zum importieren vorhanden.")
                    End If
                Else
                    ' Reached only when the DataSet holds no table after the Add. The file created
                    ' above still gets closed after this.
                    MessageBox.Show("Es sind keine Schüler-Archiv-Daten zum importieren vorhanden. (keine Tabelle gefunden)")
                End If

                ' Closing flushes the StreamWriter's buffer, so rows written earlier may not all
                ' be on disk until this runs. Reached after a complete export and on both paths
                ' where no rows are exported.
                Output.Close()
            Else
                ' m_ErrMessage limits this message to the first click without the source file.
                ' Later clicks do nothing visible unless the flag is reset elsewhere.
                If m_ErrMessage = False Then
                    ' On this path no output file is created or opened, so an earlier SARCHIV.txt
                    ' stays untouched.
                    MessageBox.Show("Sie haben ihre S-Plan-Dateien noch nicht importiert")
                    ' The flag is a field shared with the other export handlers of this form. A
                    ' missing-file message already shown by one of them also silences this one.
                    m_ErrMessage = True
                End If
            End If


        Catch ex As Exception
            ' The exception detail is discarded, and only this fixed text reaches the user.
            If Not Output Is Nothing Then Output.Close()
            ' Output was closed just before this, so rows written before the failure are flushed
            ' to the file even though the run ended in an error.
            MessageBox.Show("Es gab einen unbekannten Fehler.")
        Finally
            ' Runs on every exit path: after a complete export, an empty table, a missing source
            ' file, a cancel through Exit Sub, and any exception handled above.
            Me.activateForm(True)
        End Try


    End Sub


End Class
