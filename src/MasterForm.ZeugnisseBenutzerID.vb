' Writes the tilde-separated header row of a report export, and builds the user ID and password
' text for one teacher abbreviation. WriteDefZeugnisse only emits column names to the given
' writer. IMPBENID scans a copy of the table returned by popIT("BENID.SBF"). It returns text made
' of tilde-terminated fields, shaped to be joined into a tilde-delimited record line.
Imports System.IO

Partial Public Class MasterForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes only the header line, at the writer's current position, so any rows written before
    ''' this call would come ahead of the header.
    ''' </summary>
    Private Sub WriteDefZeugnisse(ByVal writer As StreamWriter)
        ' Four leading columns are followed by 40 groups of eight subject fields, numbered 1 to
        ' 40, for 324 columns in all. Data rows written under this header must keep the same order
        ' and count.
        Dim ref_header As String = "ZeugnisArt~ZDRUCKNR~ZeugnisText~SCHUELER_ID~Fachlangname1~Fachkurzname1~Druckfolge1~NoteLang1~NoteKurz1~KursArt1~FachArt1~Wertung1~Fachlangname2~Fachkurzname2~Druckfolge2~NoteLang2~NoteKurz2~KursArt2~FachArt2~Wertung2~Fachlangname3~Fachkurzname3~Druckfolge3~NoteLang3~NoteKurz3~KursArt3~FachArt3~Wertung3~Fachlangname4~Fachkurzname4~Druckfolge4~NoteLang4~NoteKurz4~KursArt4~FachArt4~Wertung4~Fachlangname5~Fachkurzname5~Druckfolge5~NoteLang5~NoteKurz5~KursArt5~FachArt5~Wertung5~Fachlangname6~Fachkurzname6~Druckfolge6~NoteLang6~NoteKurz6~KursArt6~FachArt6~Wertung6~Fachlangname7~Fachkurzname7~Druckfolge7~NoteLang7~NoteKurz7~KursArt7~FachArt7~Wertung7~Fachlangname8~Fachkurzname8~Druckfolge8~NoteLang8~NoteKurz8~KursArt8~FachArt8~Wertung8~Fachlangname9~Fachkurzname9~Druckfolge9~NoteLang9~NoteKurz9~KursArt9~FachArt9~Wertung9~Fachlangname10~Fachkurzname10~Druckfolge10~NoteLang10~NoteKurz10~KursArt10~FachArt10~Wertung10~Fachlangname11~Fachkurzname11~Druckfolge11~NoteLang11~NoteKurz11~KursArt11~FachArt11~Wertung11~Fachlangname12~Fachkurzname12~Druckfolge12~NoteLang12~NoteKurz12~KursArt12~FachArt12~Wertung12~Fachlangname13~Fachkurzname13~Druckfolge13~NoteLang13~NoteKurz13~KursArt13~FachArt13~Wertung13~Fachlangname14~Fachkurzname14~Druckfolge14~NoteLang14~NoteKurz14~KursArt14~FachArt14~Wertung14~Fachlangname15~Fachkurzname15~Druckfolge15~NoteLang15~NoteKurz15~KursArt15~FachArt15~Wertung15~Fachlangname16~Fachkurzname16~Druckfolge16~NoteLang16~NoteKurz16~KursArt16~FachArt16~Wertung16~Fachlangname17~Fachkurzname17~Druckfolge17~NoteLang17~NoteKurz17~KursArt17~FachArt17~Wertung17~Fachlangname18~Fachkurzname18~Druckfolge18~NoteLang18~NoteKurz18~KursArt18~FachArt18~Wertung18~Fachlangname19~Fachkurzname19~Druckfolge19~NoteLang19~NoteKurz19~KursArt19~FachArt19~Wertung19~Fachlangname20~Fachkurzname20~Druckfolge20~NoteLang20~NoteKurz20~KursArt20~FachArt20~Wertung20~Fachlangname21~Fachkurzname21~Druckfolge21~NoteLang21~NoteKurz21~KursArt21~FachArt21~Wertung21~Fachlangname22~Fachkurzname22~Druckfolge22~NoteLang22~NoteKurz22~KursArt22~FachArt22~Wertung22~Fachlangname23~Fachkurzname23~Druckfolge23~NoteLang23~NoteKurz23~KursArt23~FachArt23~Wertung23~Fachlangname24~Fachkurzname24~Druckfolge24~NoteLang24~NoteKurz24~KursArt24~FachArt24~Wertung24~Fachlangname25~Fachkurzname25~Druckfolge25~NoteLang25~NoteKurz25~KursArt25~FachArt25~Wertung25~Fachlangname26~Fachkurzname26~Druckfolge26~NoteLang26~NoteKurz26~KursArt26~FachArt26~Wertung26~Fachlangname27~Fachkurzname27~Druckfolge27~NoteLang27~NoteKurz27~KursArt27~FachArt27~Wertung27~Fachlangname28~Fachkurzname28~Druckfolge28~NoteLang28~NoteKurz28~KursArt28~FachArt28~Wertung28~Fachlangname29~Fachkurzname29~Druckfolge29~NoteLang29~NoteKurz29~KursArt29~FachArt29~Wertung29~Fachlangname30~Fachkurzname30~Druckfolge30~NoteLang30~NoteKurz30~KursArt30~FachArt30~Wertung30~Fachlangname31~Fachkurzname31~Druckfolge31~NoteLang31~NoteKurz31~KursArt31~FachArt31~Wertung31~Fachlangname32~Fachkurzname32~Druckfolge32~NoteLang32~NoteKurz32~KursArt32~FachArt32~Wertung32~Fachlangname33~Fachkurzname33~Druckfolge33~NoteLang33~NoteKurz33~KursArt33~FachArt33~Wertung33~Fachlangname34~Fachkurzname34~Druckfolge34~NoteLang34~NoteKurz34~KursArt34~FachArt34~Wertung34~Fachlangname35~Fachkurzname35~Druckfolge35~NoteLang35~NoteKurz35~KursArt35~FachArt35~Wertung35~Fachlangname36~Fachkurzname36~Druckfolge36~NoteLang36~NoteKurz36~KursArt36~FachArt36~Wertung36~Fachlangname37~Fachkurzname37~Druckfolge37~NoteLang37~NoteKurz37~KursArt37~FachArt37~Wertung37~Fachlangname38~Fachkurzname38~Druckfolge38~NoteLang38~NoteKurz38~KursArt38~FachArt38~Wertung38~Fachlangname39~Fachkurzname39~Druckfolge39~NoteLang39~NoteKurz39~KursArt39~FachArt39~Wertung39~Fachlangname40~Fachkurzname40~Druckfolge40~NoteLang40~NoteKurz40~KursArt40~FachArt40~Wertung40"
        writer.WriteLine(ref_header)
    End Sub

    ''' <summary>
    ''' Returns BenutzerID~"PW"~ for the first row whose LehrerKZ equals Lehrerkz. For example, ID
    ''' mm01 with password abc gives mm01~"abc"~. Without a match, or on an outer error, it returns
    ''' ~~, which is two empty fields.
    ''' </summary>
    Private Function IMPBENID(ByVal Lehrerkz As String) As String
        Dim BenID As String
        ' Default result when no row matches: two empty tilde-terminated fields.
        Dim res As String = "~~"
        Dim BEN As DataSet
        Dim BenRow As DataRow
        Try
            BEN = New DataSet()
            ' The loop works on a copy of the table placed in a new DataSet, so it reads that copy
            ' rather than the table popIT returned.
            BEN.Tables.Add(popIT("BENID.SBF").Copy)
            For Each BenRow In BEN.Tables(0).Rows
                Try
                    ' If a row's LehrerKZ cannot be compared, the error is caught by the row-level
                    ' handler. That handler resets res to ~~, and the next row is tried.
                    If (Lehrerkz = BenRow("LehrerKZ")) Then
                        Try
                            ' A null BenutzerID gives an empty first field, so the result becomes
                            ' ~"abc"~ for password abc.
                            If (IsDBNull(BenRow("BenutzerID"))) Then
                                BenID = ""
                            Else
                                BenID = BenRow("BenutzerID")
                            End If
                            res = BenID & "~"
                        Catch ex As Exception
                            BenID = ""
                        End Try
                        Try
                            ' A null password becomes an empty value, which is still wrapped in
                            ' quotes as "" when appended.
                            If (IsDBNull(BenRow("PW"))) Then
                                BenID = ""
                            Else
                                BenID = BenRow("PW")
                            End If
                        Catch ex As Exception
                            BenID = ""
                        End Try
                        res = res & """" & BenID & """~"
                        ' Stops at the first matching row, so later rows with the same
                        ' abbreviation are never read.
                        Exit For
                    End If
                Catch ex As Exception
                    res = "~~"
                End Try
            Next
        Catch ex As Exception
            ' Any failure while building or filling the DataSet also yields the empty two-field
            ' result ~~.
            res = "~~"
        End Try
        Return res
    End Function

End Class
