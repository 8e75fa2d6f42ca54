' Turns one source DataRow of certificate data into a stored certificate header and a
' tilde-separated line of subject grades, and handles the status display and log-file buttons of
' the main form. createZeugnis_Kopf copies named columns into an APT_ZEUGNIS_KOPF, inserts it into
' the database and returns it. createZeugnisNoten reads up to 40 numbered subject column groups
' from a row and writes them to a StreamWriter that the caller owns and must keep open. Every
' column read has its own Try, so a missing column or an unconvertible value skips only that field
' and the rest of the record is still processed. A timer copies the reader's status text into the
' title bar.
Imports System.IO
Imports JMJ.sbfreader
Partial Public Class MasterForm
    Inherits System.Windows.Forms.Form

#Region "member"

#End Region

    ''' <summary>
    ''' Builds the header from the row plus three IDs supplied by the caller. The IDs are set first
    ''' and unconditionally, so they are present even if every column read fails. A field whose read
    ''' fails keeps whatever value the new object started with, except where the Catch assigns an
    ''' explicit fallback.
    ''' </summary>
    Private Function createZeugnis_Kopf(ByRef u_tmpSZeunotDr As DataRow, ByVal u_Zeugnis_ID As String, ByVal u_APT_ZEUGNIS_JAHRGANG_ID As String, ByVal u_Schueler_id As String) As APT_ZEUGNIS_KOPF

        Dim tmpZ_Kopf As New APT_ZEUGNIS_KOPF

        tmpZ_Kopf.ZEK_ZEU_ZEUGNIS_ID = u_Zeugnis_ID
        tmpZ_Kopf.ZEK_ZEJ_ZEUGNIS_JAHRGANG_ID = u_APT_ZEUGNIS_JAHRGANG_ID
        tmpZ_Kopf.ZEK_SCH_SCHUELER_ID = u_Schueler_id


        With u_tmpSZeunotDr
            Try ' Nur sonst sondern müssen 8 rein
                ' CStr throws on a DBNull cell, so a null column leaves these text fields unset
                ' instead of storing an empty string.
                tmpZ_Kopf.ZEK_FACHRICHTUNG = CStr(.Item("Fachrichtung"))
            Catch ex As Exception

            End Try
            Try
                tmpZ_Kopf.ZEK_BD_BERUFSFELD = CStr(.Item("BerufsFeld")) ' Anlage neues Feld
            Catch ex As Exception

            End Try


            Try
                tmpZ_Kopf.ZEK_KONFERENZ_DATUM = CStr(.Item("KonferenzDatum"))
            Catch ex As Exception

            End Try


            Try
                tmpZ_Kopf.ZEK_AUSGABE_DATUM = CStr(.Item("AusgabeDatum"))
            Catch ex As Exception

            End Try

            Try
                ' A numeric cell or numeric text such as "3" becomes 3. An empty or null cell
                ' throws, and the count keeps its prior value.
                tmpZ_Kopf.ZEK_VERSAEUMTE_TAGE = CInt(.Item("VersaumteTage"))
            Catch ex As Exception

            End Try
            Try
                tmpZ_Kopf.ZEK_UNENTSCHULDIGTE_TAGE = CInt(.Item("UnentschTage"))
            Catch ex As Exception

            End Try
            Try
                tmpZ_Kopf.ZEK_VERSAEUMTE_STUNDEN = CInt(.Item("VersaumteSTD"))
            Catch ex As Exception

            End Try
            Try
                tmpZ_Kopf.ZEK_UNENTSCHULDIGTE_STUNDEN = CInt(.Item("UnentschSTD"))
            Catch ex As Exception

            End Try
            Try

                ' Only an upper- or lower-case J gives True, and any other text, such as N or an
                ' empty string, gives False. If the comparison itself throws, this flag keeps its
                ' prior value because the Catch assigns nothing.
                If CBool(.Item("VersetztJN") = "J" Or .Item("VersetztJN") = "j") Then
                    tmpZ_Kopf.ZEK_VERSETZT_JN = True
                Else
                    tmpZ_Kopf.ZEK_VERSETZT_JN = False
                End If

            Catch ex As Exception


            End Try
            Try
                tmpZ_Kopf.ZEK_BERUFSFELD = CStr(.Item("Berufsfeld"))

            Catch ex As Exception


            End Try
            Try
                ' Accepts anything CDate can parse and stores it as day.month.four-digit-year
                ' text. A missing, null or non-date cell explicitly gives an empty string rather
                ' than leaving the field unset.
                tmpZ_Kopf.ZEK_BERUFSBEZEICHNUNG_AB = Format(CDate(.Item("MitWirkungVom")), "dd.MM.yyyy")
            Catch ex As Exception
                tmpZ_Kopf.ZEK_BERUFSBEZEICHNUNG_AB = ""
            End Try
            Try
                tmpZ_Kopf.ZEK_SCHWERPUNKT = CStr(.Item("Schwerpunkt"))
            Catch ex As Exception

            End Try
            Try
                tmpZ_Kopf.ZEK_RELIGIONSTEILNAHME_IN = CStr(.Item("religionsteiln"))
            Catch ex As Exception

            End Try
            Try
                ' Unlike the Versetzt flag, a failed read stores False here and for the Preis flag
                ' below, so both flags are defined for every row.
                If CBool(.Item("BelobungJN") = "J" Or .Item("BelobungJN") = "j") Then
                    tmpZ_Kopf.ZEK_BELOBIGUNG_JN = True
                Else
                    tmpZ_Kopf.ZEK_BELOBIGUNG_JN = False
                End If
            Catch ex As Exception
                tmpZ_Kopf.ZEK_BELOBIGUNG_JN = False
            End Try
            Try
                If CBool(.Item("PreisJN") = "J" Or .Item("PreisJN") = "j") Then
                    tmpZ_Kopf.ZEK_PREIS_JN = True
                Else
                    tmpZ_Kopf.ZEK_PREIS_JN = False
                End If

            Catch ex As Exception
                tmpZ_Kopf.ZEK_PREIS_JN = False
            End Try
            Try
                ' The Catch assigns nothing, so a failed read leaves this flag at its prior value.
                If CBool(.Item("abschlklasseJN") = "J" Or .Item("abschlklasseJN") = "j") Then
                    tmpZ_Kopf.ZEK_ABSCHLUSSKLASSE_JN = True
                Else
                    tmpZ_Kopf.ZEK_ABSCHLUSSKLASSE_JN = False
                End If
            Catch ex As Exception

            End Try


            Try
                If CBool(.Item("hSabschlußjn") = "J" Or .Item("hSabschlußjn") = "j") Then
                    tmpZ_Kopf.ZEK_ABSCHL_HAUPTSCHULE_JN = True
                Else
                    tmpZ_Kopf.ZEK_ABSCHL_HAUPTSCHULE_JN = False
                End If
                ' A Boolean column converts after the J check; for J or N this throws and the flag stays.
                tmpZ_Kopf.ZEK_ABSCHL_HAUPTSCHULE_JN = CBool(.Item("hSabschlußjn"))
            Catch ex As Exception

            End Try

            Try
                ' Joins the two theme columns with one space. If either column cannot be read or
                ' combined, the whole theme stays unset.
                tmpZ_Kopf.ZEK_THEMA_JAHRESARBEIT = CStr(.Item("ThemaJahrArb1") + " " + .Item("ThemaJahrArb2"))
            Catch ex As Exception

            End Try

            ' Uses the same two-stage conversion as the Hauptschule flag: the J test sets the
            ' value, a real Boolean column then overrides it, and J/N text makes CBool throw so
            ' the J result remains.
            Try
                If CBool(.Item("RSAbschlußJN") = "J" Or .Item("RSAbschlußJN") = "j") Then
                    tmpZ_Kopf.ZEK_ABSCHL_REALSCHULE_JN = True
                Else
                    tmpZ_Kopf.ZEK_ABSCHL_REALSCHULE_JN = False
                End If
                tmpZ_Kopf.ZEK_ABSCHL_REALSCHULE_JN = CBool(.Item("RSAbschlußJN"))
            Catch ex As Exception

            End Try


            Try
                If CBool(.Item("FHReifeJN") = "J" Or .Item("FHReifeJN") = "j") Then
                    tmpZ_Kopf.ZEK_FACHHOCHSCHULREIFE_JN = True
                Else
                    tmpZ_Kopf.ZEK_FACHHOCHSCHULREIFE_JN = False
                End If
                tmpZ_Kopf.ZEK_FACHHOCHSCHULREIFE_JN = CBool(.Item("FHReifeJN"))
            Catch ex As Exception

            End Try
            Try
                ' From here on the code uses ToString, so a DBNull cell yields an empty string and
                ' only a missing column leaves the field unset.
                tmpZ_Kopf.ZEK_KOPFNOTEN_TEXT = .Item("Kopfnotentext").ToString
            Catch ex As Exception

            End Try

            Try
                tmpZ_Kopf.ZEK_SCHULLEITER_BEZEICHNUNG = .Item("BezSLeiter").ToString
            Catch ex As Exception

            End Try

            Try
                tmpZ_Kopf.ZEK_SCHULLEITER_NAME = .Item("NameSLeiter").ToString
            Catch ex As Exception

            End Try

            Try
                tmpZ_Kopf.ZEK_SCHULLEITER_TITEL = .Item("TitelSLeiter").ToString
            Catch ex As Exception

            End Try

            Try
                tmpZ_Kopf.ZEK_LEHRER_BEZEICHNUNG = .Item("BezLehrer").ToString
            Catch ex As Exception

            End Try

            Try
                tmpZ_Kopf.ZEK_LEHRER_NAME = .Item("NameLehrer").ToString
            Catch ex As Exception

            End Try

            Try
                tmpZ_Kopf.ZEK_LEHRER_TITEL = .Item("TitelLehrer").ToString
            Catch ex As Exception

            End Try

            Try
                tmpZ_Kopf.ZEK_PRUEFER_BEZEICHNUNG = .Item("BezPruefer").ToString
            Catch ex As Exception

            End Try

            Try
                tmpZ_Kopf.ZEK_PRUEFER_NAME = .Item("NamePruefer").ToString
            Catch ex As Exception

            End Try
            Try
                tmpZ_Kopf.ZEK_ZEUGNIS_BEILAGE = .Item("ZeugBeilage").ToString
            Catch ex As Exception

            End Try
            Try
                tmpZ_Kopf.ZEK_ZEUGNIS_URKUNDE = .Item("ZeugnisUrkunde").ToString
            Catch ex As Exception

            End Try
            Try
                tmpZ_Kopf.ZEK_TEXT_PRAKTIKUM = .Item("Praktikumstext").ToString
            Catch ex As Exception

            End Try
            Try
                tmpZ_Kopf.ZEK_ZEUGNIS_BEMERKUNG_1 = .Item("Bemerk1").ToString
            Catch ex As Exception

            End Try
            Try
                tmpZ_Kopf.ZEK_ZEUGNIS_BEMERKUNG_2 = .Item("Bemerk2").ToString
            Catch ex As Exception

            End Try
            Try
                tmpZ_Kopf.ZEK_ZEUGNIS_BEMERKUNG_3 = .Item("Bemerk3").ToString
            Catch ex As Exception

            End Try
            Try
                ' The average is stored as the cell's text and is never parsed as a number.
                tmpZ_Kopf.ZEK_DURCHSCHNITTSNOTE = .Item("Durschnitt1").ToString
            Catch ex As Exception

            End Try
            Try
                tmpZ_Kopf.ZEK_SCHULJAHR_NR = .Item("NrDesSchuljahrs").ToString
            Catch ex As Exception

            End Try
            Try
                tmpZ_Kopf.ZEK_DURCHSCHNITTSNOTE_STUDIUM = .Item("DurchStudium").ToString
            Catch ex As Exception

            End Try

        End With
        ' The row is inserted once, after every field is filled. The insert has no Try, so a
        ' database failure propagates to the caller and no header is returned.
        tmpZ_Kopf.DBInsertAPT_ZEUGNIS_KOPF()
        Return tmpZ_Kopf
    End Function

    Private Function getZeuginsBemerkung(ByVal u_BemerkungKZ As String)

        Try

            Return 0
        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Produces one output line per row. For each index i from 1 to 40 it reads the columns
    ''' suffixed with i, such as FachKZ3 for subject 3, and appends eight fields, each followed by a
    ''' tilde. After the loop the line is padded and terminated.
    ''' </summary>
    Private Sub createZeugnisNoten(ByRef u_tmpSZeunotDr As DataRow, ByRef u_Zeugnis_Kopf As APT_ZEUGNIS_KOPF, ByRef writer As StreamWriter)

        Dim tmpZNO As APT_ZEUGNIS_NOTEN
        Dim tmpFach As String
        Dim tmpFach_Spalte1 As String
        Dim i As Integer = 1
        Dim tmpDif As Integer
        Dim z As Integer

        For i = 1 To 40 ' 50 nachgefragt

            With u_tmpSZeunotDr

                Try
                    ' A new grade object for each subject keeps values from the previous subject
                    ' from carrying over when a column read fails.
                    tmpZNO = New APT_ZEUGNIS_NOTEN

                    tmpFach = ""
                    Try
                        tmpFach = .Item("FachLangName" + CStr(i)).ToString
                    Catch ex As Exception

                    End Try
                    tmpFach_Spalte1 = ""
                    If tmpFach_Spalte1 = "-" And tmpFach = "" Then
                        Exit For
                    End If

                    Try
                        tmpZNO.ZNO_FACHNAME = tmpFach

                        tmpZNO.ZNO_FACHNAME_KURZ_BEZ = .Item("FachKZ" + CStr(i)).ToString
                    Catch ex As Exception

                    End Try
                    writer.Write(tmpFach + "~")

                    writer.Write(tmpZNO.ZNO_FACHNAME_KURZ_BEZ + "~")
                    Try
                        ' Print-order text such as "5" becomes 5. A non-numeric or empty cell
                        ' becomes 0, so this field always writes a number.
                        tmpZNO.ZNO_DRUCKFOLGE = CInt(.Item("DruckFolge" + CStr(i)).ToString)
                    Catch ex As Exception
                        tmpZNO.ZNO_DRUCKFOLGE = 0

                    End Try
                    writer.Write(tmpZNO.ZNO_DRUCKFOLGE.ToString + "~")

                    Try
                        tmpZNO.ZNO_NOTENWERT = .Item("NoteLang" + CStr(i)).ToString
                        tmpZNO.ZNO_NOTENWERT_NUMERISCH = .Item("Notekurz" + CStr(i)).ToString
                    Catch ex As Exception

                    End Try
                    ' If a failed read left this field as Nothing, ToString throws, and the outer
                    ' Catch ends the loop early with a shorter line.
                    writer.Write(tmpZNO.ZNO_NOTENWERT.ToString + "~")
                    writer.Write(tmpZNO.ZNO_NOTENWERT_NUMERISCH.ToString + "~")

                    Try
                        tmpZNO.ZNO_KURSART = .Item("KursArt" + CStr(i)).ToString
                    Catch ex As Exception

                    End Try

                    writer.Write(tmpZNO.ZNO_KURSART.ToString + "~")

                    Try
                        tmpZNO.ZNO_FACHART = .Item("Kennung" + CStr(i)).ToString
                    Catch ex As Exception

                    End Try
                    writer.Write(tmpZNO.ZNO_FACHART.ToString + "~")

                    Try
                        tmpZNO.ZNO_WERTIGKEIT = .Item("Wertung" + CStr(i)).ToString
                    Catch ex As Exception

                    End Try
                    writer.Write(tmpZNO.ZNO_WERTIGKEIT.ToString + "~")

                Catch ex As Exception
                    ' Leaving the loop keeps i at the index of the failing subject, and the
                    ' padding below depends on that value.
                    Exit For
                End Try

            End With
        Next

        tmpDif = 0

        z = 0
        ' Worked example: if the loop stops at i = 10, tmpDif is 30 and the loop from 2 to 30
        ' writes 29 tildes. After all 40 subjects, i is 41, tmpDif is -1 and no padding is
        ' written.
        tmpDif = 40 - i
        For z = 2 To tmpDif
            writer.Write("~")
        Next

        ' The final tilde and the line break are written in every case, even when no subject field
        ' was written.
        writer.WriteLine("~")

    End Sub

    Private Function createJahrgang_ID(ByVal u_Jahrgang As String) As Integer
        Return 0
    End Function

#Region "Anzeige"
    Private Sub timSBFREADER_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timSBFREADER.Tick

        ' Copies the reader's current status message into the window title on every timer tick.
        Me.Text = SbfReader.StatusMeldung
        ' Wenn Button gedrückt wird
        If m_Steuerung.GetMerkerReorg() = True Then
            Return
        End If

    End Sub
#End Region

#Region "Button Click"
    ' Anzeige Protokolle des Reorganigssplauns
    Private Sub ButtonProtokolle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonProtokolle.Click

        ' Each log file is checked and opened separately. Both may open, one may open while a
        ' message reports the other, or two messages may appear.
        If (File.Exists(Application.StartupPath + "\ProtokollFehler.txt")) Then
            Try
                ' The Info file's process below replaces m_proc_Reorg, so after this handler the
                ' field refers only to the last process started.
                m_proc_Reorg = New Process
                With m_proc_Reorg
                    .EnableRaisingEvents = False
                    With .StartInfo
                        .FileName = Application.StartupPath + "\ProtokollFehler.txt"
                        .Arguments = ""
                        .Verb = "open"                  'Options -> Folder Options -> File Types -> Txt()
                        .WindowStyle = ProcessWindowStyle.Normal
                        ' The open verb only takes effect with shell execution, so the text file
                        ' opens in the program associated with .txt files.
                        .UseShellExecute = True
                    End With
                    Try
                        .Start()
                    Catch e1 As Exception
                        ' A failed start shows the full exception text and does not end the
                        ' handler, so the Info file is still tried afterwards.
                        MsgBox(e1.ToString, vbCritical + vbOKOnly, "Fehler bei Aufruf!")
                    End Try
                End With
            Catch ex As Exception

            End Try
        Else
            MessageBox.Show("Es sind keine Fehler aufgetreten.")
        End If

        If (File.Exists(Application.StartupPath + "\ProtokollInfo.txt")) Then
            Try
                m_proc_Reorg = New Process
                With m_proc_Reorg
                    .EnableRaisingEvents = False
                    With .StartInfo
                        .FileName = Application.StartupPath + "\ProtokollInfo.txt"
                        .Arguments = ""
                        .Verb = "open"                  'Options -> Folder Options -> File Types -> Txt()
                        .WindowStyle = ProcessWindowStyle.Normal
                        .UseShellExecute = True
                    End With
                    Try
                        .Start()
                    Catch e1 As Exception
                        MsgBox(e1.ToString, vbCritical + vbOKOnly, "Fehler bei Aufruf!")
                    End Try
                End With
            Catch ex As Exception

            End Try
        Else
            MessageBox.Show("Es gibt keine weiterführenden Informationen")
        End If

    End Sub

    Private Sub ButtonClosePRG_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonClosePRG.Click
        Me.Close()
    End Sub
#End Region
End Class
