' Helpers for an export run on the main form. They turn codes, keys or names from the source data
' into the numeric IDs of reference tables, clean class names for use as file names, check lesson
' rows for duplicates and write the tilde-separated header line of each export file. The table
' lookups read the shared DataSet m_DS_Referenzlisten, which must already hold the named tables
' when they are called. The value-list lookups instead pass a list number to
' GetWerteliste_WL_WERTELISTE_ID or GetWerteliste_wl_schluessel. Most lookups fall back to a fixed
' ID or to 0 when the input is empty or nothing matches. Several functions return numbers from
' String functions, and one handler sets a property on an Object, so the file relies on implicit
' conversion and late binding under Option Strict Off.
Imports NetFrameWork.XML
Imports Microsoft.Win32
Imports NetFrameWork.FileOps
Imports System.IO
Imports System.Runtime.InteropServices

Partial Public Class MasterForm
    Inherits System.Windows.Forms.Form


#Region "Hilfsfunktionen für Export"
    ''' <summary>
    ''' Maps a code to KB_KAMMERBEZIRK_ID by comparing it with the ID, KB_KUERZEL and KB_SCHLUESSEL
    ''' of each row. The first matching row wins. It returns 0 for an empty code, when there is no
    ''' match, when the table is empty, or on any exception, such as a missing table or a
    ''' non-numeric ID.
    ''' </summary>
    Private Function GetKammerbezirkID(ByVal szKammerbezirk As String) As Integer
        ' The Try also covers a missing table: Tables returns Nothing for an unknown name, and
        ' reading Rows on it throws, which lands in the Catch.
        Try

            Dim RowIndex As DataRow
            Dim tblKammerbezirk As DataTable

            tblKammerbezirk = m_DS_Referenzlisten.Tables("SVN_SD_KAMMERBEZIRK")
            ' And does not short-circuit, so Rows.Count is read even for an empty code, and a
            ' missing table throws in that case too; the result is 0 either way.
            If tblKammerbezirk.Rows.Count > 0 And szKammerbezirk <> "" Then
                For Each RowIndex In tblKammerbezirk.Rows
                    ' Values are compared as text, and DBNull.ToString() yields "", which the
                    ' non-empty code never equals.
                    If szKammerbezirk = RowIndex.Item("KB_KAMMERBEZIRK_ID").ToString() Or _
                       szKammerbezirk = RowIndex.Item("KB_KUERZEL").ToString() Or _
                       szKammerbezirk = RowIndex.Item("KB_SCHLUESSEL").ToString() Then
                        szKammerbezirk = CStr(CInt(RowIndex.Item("KB_KAMMERBEZIRK_ID")))
                        GetKammerbezirkID = CInt(RowIndex.Item("KB_KAMMERBEZIRK_ID"))
                        Exit Function
                    End If
                Next
                GetKammerbezirkID = 0
            Else
                GetKammerbezirkID = 0
            End If
        Catch ex As Exception
            GetKammerbezirkID = 0
        End Try
    End Function
    ''' <summary>
    ''' Returns the SG_STAATSANGEH_ID of the first matching row of SVN_SD_STAATSANGEH as text, or
    ''' "0" when the input is empty, nothing matches or any step throws. For example, a row whose
    ''' SG_KUERZEL is "XY" and whose ID is 5 turns "XY" into "5".
    ''' </summary>
    Private Function GetStaatsAngehID2(ByVal szStaatsAngeID As String) As String
        Try
            If szStaatsAngeID <> "" Then
                Dim RowIndex As DataRow
                Dim tblStaatsange As DataTable
                tblStaatsange = m_DS_Referenzlisten.Tables("SVN_SD_STAATSANGEH")

                ' "000" is answered before any row is read: 118 is converted to the string "118",
                ' so this case works even when the table is missing.
                If szStaatsAngeID = "000" Then
                    Return 118
                End If
                For Each RowIndex In tblStaatsange.Rows
                    ' The first row wins if any of the four columns equals the input. Short and
                    ' long names are accepted as well as keys; DBNull compares as "".
                    If szStaatsAngeID = RowIndex.Item("SG_KURZ_BEZEICHNUNG").ToString() Or _
                        szStaatsAngeID = RowIndex.Item("SG_LANG_BEZEICHNUNG").ToString() Or _
                        szStaatsAngeID = RowIndex.Item("SG_KUERZEL").ToString() Or _
                        szStaatsAngeID = RowIndex.Item("SG_SCHLUESSEL").ToString() Then
                        ' CStr on a DBNull ID throws InvalidCastException, which the empty Catch
                        ' turns into the "0" at the end.
                        szStaatsAngeID = CStr(RowIndex.Item("SG_STAATSANGEH_ID"))
                        Return (szStaatsAngeID)
                    End If
                Next
                ' Reached when the loop ends without a match; the Return at the end serves an
                ' empty input and any exception.
                Return ("0")

            End If
        Catch ex As Exception
        End Try

        Return ("0")
    End Function
    ''' <summary>
    ''' Passes the value straight on, so results match GetStaatsAngehID2, including the "000" case
    ''' and the "0" fallback.
    ''' </summary>
    Private Function GetStaatsAngehViaSTring(ByVal szStaatsAnge As String) As String
        Return GetStaatsAngehID2(szStaatsAnge)
    End Function

    ''' <summary>
    ''' sender is typed Object, so setting Text is late-bound and throws at run time if the sender
    ''' has no Text property. The handler changes only the caption.
    ''' </summary>
    Private Sub btnAbbrechen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbbrechen.Click
        sender.Text = "abbrechen...."
    End Sub

    Private Function GetRaum_ID(ByRef u_dsRaum As DataSet, ByVal Raum_id As String) As String

        Try
        Catch ex As Exception

        End Try

        Return Raum_id
    End Function
    Private Function GetFolgeklasseID(ByVal fk As String) As String
        'Siehe BSST_BILDSTAND_ID
        Try
        Catch ex As Exception

        End Try

        Return fk
    End Function
    ''' <summary>
    ''' Returns AbtBez from the first row of the DataSet's first table whose AbtNr equals Abt_id, or
    ''' the literal text "NULL" on any failure.
    ''' </summary>
    Private Function GetAbteilung(ByRef u_dsAbt As DataSet, ByVal Abt_id As String) As String
        Try
            Dim foundAbteilungRows() As DataRow
            ' Apostrophes are doubled so that the value stays one string literal in the Select
            ' filter; for example, O'B becomes 'O''B'.
            foundAbteilungRows = u_dsAbt.Tables(0).Select("AbtNr = '" & Replace(Abt_id, "'", "''") & "'")

            ' With no match the array is empty and index 0 throws IndexOutOfRangeException; that
            ' error and a DBNull AbtBez, which cannot convert to String, both end in the Catch.
            Return (foundAbteilungRows(0).Item("AbtBez"))
        Catch ex As Exception
            Return "NULL"
        End Try

    End Function


    ''' <summary>
    ''' A non-empty value is looked up in value list 24, passed as the string "24". An empty value
    ''' gets the fixed ID 672, returned as "672".
    ''' </summary>
    Private Function GetKlassenArtID(ByVal szKlassenArt As String) As String
        If szKlassenArt <> "" Then
            Return CStr(GetWerteliste_WL_WERTELISTE_ID(szKlassenArt, CStr(24)))
        Else
            Return 672
        End If

    End Function

    ''' <summary>
    ''' Unlike its neighbours, this calls GetWerteliste_wl_schluessel with list "39" rather than the
    ''' WL_WERTELISTE_ID lookup. An empty input returns "1990".
    ''' </summary>
    Private Function GetMutterspracheID(ByVal szMuttersprache As String) As String
        If szMuttersprache <> "" Then
            Return CStr(GetWerteliste_wl_schluessel(szMuttersprache, "39"))
        Else
            Return 1990
        End If
    End Function

    ''' <summary>
    ''' Looks up list 55; an empty input yields "1248" without any lookup.
    ''' </summary>
    Private Function GetSchulpflichtID(ByVal szSchulPflicht As String) As String
        If szSchulPflicht <> "" Then
            Return CStr(GetWerteliste_WL_WERTELISTE_ID(szSchulPflicht, CStr(55)))
        Else
            Return "1248"
        End If
    End Function

    ''' <summary>
    ''' Looks up list 12. The empty case returns the Integer 0, which converts to "0".
    ''' </summary>
    Private Function GetBetreuungsArtID(ByVal szBetreuungsart As String) As String
        If szBetreuungsart <> "" Then
            Return CStr(GetWerteliste_WL_WERTELISTE_ID(szBetreuungsart, CStr(12)))
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Looks up list 8; an empty input gives "0".
    ''' </summary>
    Private Function GetBehindArtID(ByVal szBehinderungsArt As String) As String
        If szBehinderungsArt <> "" Then
            Return CStr(GetWerteliste_WL_WERTELISTE_ID(szBehinderungsArt, CStr(8)))
        Else
            Return "0"
        End If
    End Function

    ''' <summary>
    ''' Maps the source status code to one of three fixed IDs. Any code not listed, including an
    ''' empty string or Nothing, gets 811 just like "7". For example, "9" gives 812 and "6" falls to
    ''' Case Else and gives 811.
    ''' </summary>
    Private Function GetSCHStatusID(ByVal u_szSCHStatus As String) As Integer
        ' The cases compare text exactly, so "05" or " 5" do not match "5" and end in Case Else.
        Select Case u_szSCHStatus
            Case "5"
                Return 809 'entlassen
            Case "7"
                Return 811 'aktiv
            Case "8", "9", "10"
                Return 812 'ehemalig
            Case Else
                Return 811 'aktiv
        End Select
    End Function

    ''' <summary>
    ''' Returns ABF_AUSBILDUNGSBERUF_ID of the first row of SVN_SD_AUSBILDUNGSBERUF whose key, short
    ''' name, abbreviation or long name equals the input. An empty input or no match reaches End
    ''' Function without a Return, so the Integer default 0 comes back.
    ''' </summary>
    Private Function getAberufiD(ByVal szBerufsNr As String) As Integer
        If szBerufsNr <> "" Then
            Dim BerufID As String = ""
            If szBerufsNr <> "" Then
                Dim RowIndex As DataRow
                Dim tblAusbildungsberuf As DataTable
                ' There is no Try in this function. A missing table or a non-numeric ID raises
                ' to the caller; DBNull compares as "".
                tblAusbildungsberuf = m_DS_Referenzlisten.Tables("SVN_SD_AUSBILDUNGSBERUF")
                For Each RowIndex In tblAusbildungsberuf.Rows
                    If szBerufsNr = RowIndex.Item("ABF_SCHLUESSEL").ToString() Or _
                         szBerufsNr = RowIndex.Item("ABF_KURZ_BEZEICHNUNG").ToString() Or _
                         szBerufsNr = RowIndex.Item("ABF_KUERZEL").ToString() Or _
                         szBerufsNr = RowIndex.Item("ABF_LANG_BEZEICHNUNG").ToString() Then
                        BerufID = CStr(RowIndex.Item("ABF_AUSBILDUNGSBERUF_ID"))
                        ' CInt goes through the text form: an ID shown as "123" gives 123, and a
                        ' non-numeric value throws to the caller.
                        Return CInt(BerufID)
                    End If
                Next
            End If

        End If
    End Function

    ''' <summary>
    ''' The result of the list-52 lookup is returned as it is, so a 0 from it passes through. An
    ''' empty input gets 1240 without a lookup.
    ''' </summary>
    Private Function GetHerkunftsartID(ByVal szHerkunft As String) As Integer

        If szHerkunft <> "" Then
            Return GetWerteliste_WL_WERTELISTE_ID(szHerkunft, "52")
        Else
            Return 1240
        End If

    End Function

    ''' <summary>
    ''' An empty input and a list-26 lookup that returns 0 both give 700, so unlike
    ''' GetHerkunftsartID this function never returns 0.
    ''' </summary>
    Private Function GetKonfessionID(ByVal szKonfession As String) As Integer

        If szKonfession <> "" Then
            Dim ID As Integer = GetWerteliste_WL_WERTELISTE_ID(szKonfession, "26")
            If ID = 0 Then
                Return 700
            Else
                Return ID
            End If
        Else
            Return 700
        End If

    End Function

    ''' <summary>
    ''' Replaces every \ ? / : * &lt; &gt; | with a hyphen; Windows does not allow these characters
    ''' in file names. For example, "10a/b:2" becomes "10a-b-2". A Nothing argument throws at the
    ''' first IndexOf.
    ''' </summary>
    Private Function namegueltig(ByVal strKLANAME As String) As String

        Dim xAsc As Integer

        xAsc = strKLANAME.IndexOf("\")
        ' Remove followed by Insert at the same index swaps one character, and each search starts
        ' again from the beginning. The loop ends because the hyphen is never the character being
        ' searched for.
        While xAsc <> -1
            strKLANAME = strKLANAME.Remove(xAsc, 1)
            strKLANAME = strKLANAME.Insert(xAsc, "-")
            xAsc = strKLANAME.IndexOf("\")
        End While

        ' Each further block repeats the same pattern for one character. Since every replacement
        ' is the same hyphen, the order of the blocks does not change the result.
        xAsc = strKLANAME.IndexOf("?")
        While xAsc <> -1
            strKLANAME = strKLANAME.Remove(xAsc, 1)
            strKLANAME = strKLANAME.Insert(xAsc, "-")
            xAsc = strKLANAME.IndexOf("?")
        End While

        xAsc = strKLANAME.IndexOf("/")
        While xAsc <> -1
            strKLANAME = strKLANAME.Remove(xAsc, 1)
            strKLANAME = strKLANAME.Insert(xAsc, "-")
            xAsc = strKLANAME.IndexOf("/")
        End While

        xAsc = strKLANAME.IndexOf(":")
        While xAsc <> -1
            strKLANAME = strKLANAME.Remove(xAsc, 1)
            strKLANAME = strKLANAME.Insert(xAsc, "-")
            xAsc = strKLANAME.IndexOf(":")
        End While

        xAsc = strKLANAME.IndexOf("*")
        While xAsc <> -1
            strKLANAME = strKLANAME.Remove(xAsc, 1)
            strKLANAME = strKLANAME.Insert(xAsc, "-")
            xAsc = strKLANAME.IndexOf("*")
        End While

        xAsc = strKLANAME.IndexOf("<")
        While xAsc <> -1
            strKLANAME = strKLANAME.Remove(xAsc, 1)
            strKLANAME = strKLANAME.Insert(xAsc, "-")
            xAsc = strKLANAME.IndexOf("<")
        End While

        xAsc = strKLANAME.IndexOf(">")
        While xAsc <> -1
            strKLANAME = strKLANAME.Remove(xAsc, 1)
            strKLANAME = strKLANAME.Insert(xAsc, "-")
            xAsc = strKLANAME.IndexOf(">")
        End While

        xAsc = strKLANAME.IndexOf("|")
        While xAsc <> -1
            strKLANAME = strKLANAME.Remove(xAsc, 1)
            strKLANAME = strKLANAME.Insert(xAsc, "-")
            xAsc = strKLANAME.IndexOf("|")
        End While
        Return strKLANAME

    End Function

#End Region

#Region "Sonstiges"

    ''' <summary>
    ''' Returns True as soon as one row of the table equals newUE in Stunde, LehrerName, LehrerID,
    ''' KursName, RaumName and KursID. Other columns are ignored. An empty table, or rows that never
    ''' match on all six, give False.
    ''' </summary>
    Private Function verifyUE(ByRef dsLehrerXML As DataTable, ByRef newUE As DataRow) As Boolean
        Dim row As DataRow
        For Each row In dsLehrerXML.Rows
            ' The nested Ifs stop at the first field that differs. The values are compared as
            ' text, so DBNull (no room, say) compares as "".
            If row.Item("Stunde").ToString() = newUE.Item("Stunde").ToString() Then
                If newUE.Item("LehrerName").ToString() = row.Item("LehrerName").ToString() Then
                    If newUE.Item("LehrerID").ToString() = row.Item("LehrerID").ToString() Then
                        If newUE.Item("KursName").ToString() = row.Item("KursName").ToString() Then
                            If newUE.Item("RaumName").ToString() = row.Item("RaumName").ToString() Then
                                If newUE.Item("KursID").ToString() = row.Item("KursID").ToString() Then
                                    Return True
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next
        ' Reached only after every row was checked, so each call scans the whole table when there
        ' is no duplicate.
        Return False
    End Function

#End Region

#Region "Write default textline"
    ''' <summary>
    ''' Writes the header line of the teacher export. The column names are joined by "~" with a
    ''' trailing "~", so splitting the line on "~" yields one empty item after the last name. The
    ''' writer is neither flushed nor closed here; the caller keeps ownership of it.
    ''' </summary>
    Private Sub WriteDefLehrer(ByVal writer As System.IO.StreamWriter)
        Const DefaultLehrer As String = _
        "LehrerKZ~Geschlecht~Titel~LehrerName~LehrerVorname~Privatstrasse~HausNr~Bundesland~" & _
        "LandRegion~Wohnort~Wohnortsteil~PrivatPLZ~NationKZ~LehrerID~PrivatTelefon~PrivatHandy~" & _
        "Schultelefon~PrivatFax~privateEMail~Geburtsort~Passwort~LehrerAmtsbez~PersonalNummer~" & _
        "Funktionsstelle~GFunktionsstell~AbtNr~Konfession~Familienstand~EStatLehAnzKind~" & _
        "DatBehindAusw~BehindKategorie~BehinderGrad~SchulEMail~Lehrerzimmer~LehrerPfadBMP~" & _
        "LehrerStatus~DienstArt~StatKennziffer~Geburtstag~Namenszusatz~AnsparVon~AnsparBis~" & _
        "Ansparphase~EStatLehAnzKind~VorausGebTermin~TatsGebTermin~MutterschutzVon~MutterschutzBis~" & _
        "AusfallVon~AusfallBis~BeschaeftSeit~LBVArbeitsGebt~BehinderGrad~DatBehindAusw~" & _
        "Schuleintritt~Schulaustritt~StellvertrStd~Geburtsname~AMS_MAUABZURECH~" & _
        "AMS_MAUMINUSLJ~AMS_MAUMINUSVJ~AMS_MAUPLUSVJ~AMS_MAUPLUSLJ~AMS_UANFREMDSCHU~" & _
        "AMS_SNR~AMS_STATKENNZIFFER~AMS_ZNR~AMS_DNR~AMS_LANR~AMS_LNR~AMS_ANR~AMS_FREMDESCHULE~" & _
        "AMS_DEPUTAT_SOLL~AMS_DEPUTAT_IST~AMS_ANSPAR_VON~AMS_ANSPAR_BIS~" & _
        " AMS_PLUS_MINUS_STD~AMS_ZUHALTENDSTUND~AMS_KEIN_LBV_LEHRER_JN~AMS_STATISTIK_TEXT~" & _
        "AMS_ERMAS_STD_ZIFF1~AMS_ERMAS_STD_ZIFF2~AMS_ERMAS_STD_ZIFF3~AMS_ERMAS_STD_ZIFF4~" & _
        "AMS_ERMAS_STD_ZIFF5~AMS_REDUKTIONGRUND1~AMS_REDUKTIONGRUND2~AMS_REDUKTIONGRUND3~" & _
        "AMS_REDUKTIONGRUND4~AMS_REDUKTIONGRUND5~AMS_ERMASS_STD1~AMS_ERMASS_STD2~" & _
        "AMS_ERMASS_STD3~AMS_ERMASS_STD4~AMS_ERMASS_STD5~AMS_D_STELLEN_RED1~" & _
        " AMS_D_STELLEN_RED2~AMS_D_STELLEN_RED3~AMS_D_STELLEN_RED4~AMS_D_STELLEN_RED5~" & _
        "AMS_REDUKTION_VON1~AMS_REDUKTION_VON2~" & _
        "AMS_REDUKTION_VON3~AMS_REDUKTION_VON4~AMS_REDUKTION_VON5~AMS_REDUKTION_BIS1~" & _
        "AMS_REDUKTION_BIS2~AMS_REDUKTION_BIS3~AMS_REDUKTION_BIS4~AMS_REDUKTION_BIS5~" & _
        "AMS_ZUS_BEM_ERMAES1~AMS_ZUS_BEM_ERMAES2~AMS_ZUS_BEM_ERMAES3~AMS_ZUS_BEM_ERMAES4~" & _
        "AMS_ZUS_BEM_ERMAES5~AMS_RED_POOL1~AMS_RED_POOL2~AMS_RED_POOL3~AMS_RED_POOL4~" & _
        "AMS_RED_POOL5~ANMELDENAME~PASSWORT~"
        ' The Const is built from concatenated literals at compile time, so the line is identical
        ' on every call.
        writer.WriteLine(DefaultLehrer)
    End Sub
    ''' <summary>
    ''' Header for the companies export. Unlike the teacher line it has no trailing separator, so
    ''' its last field is HausNr.
    ''' </summary>
    Private Sub WriteDefBetriebe(ByVal writer As System.IO.StreamWriter)
        Const DefaultBetriebe As String = "FirmaId~FirmenName1~FirmenName2~FirmenName3~Strasse~" & _
          "PLZ~Bemerkung~ArbeitsamtsBez~IHKJN~Ort~Ortsteil~Postfach~PLZ_Postfach~Land~AusbilderJN~" & _
          "TelefonZentrale~TelefaxZentrale~eMail~VerlagJN~LieferantJN~SchuleJN~KammerJN~" & _
          "FoerderVerJN~sonstigeJN~InternetAdresse~SuchbegriffName~SuchbegriffBran~" & _
          "Anrede~NameFirmenleite~DruchwahlLeiter~" & _
          "NameAusbil1~DurchwahlAB1~NameAusbil2~DurchwahlAB2~" & _
          "NameAusbil3~DurchwahlAB3~NameAusbil4~DurchwahlAB4~NameAusbil5~DurchwahlAB5~" & _
         "BemLeiter~BemAusb1~BemAusb2~BemAusb3~BemAusb4~BemAusb5~WL_WERTELISTE_ID5~" & _
         "KB_KAMMERBEZIRK_ID~SG_STAATSANGEH_ID~HausNr"
        'Quelle: Maske FI => SVN_SD_BETRIEB_ART
        writer.WriteLine(DefaultBetriebe)

    End Sub
    ''' <summary>
    ''' Eighteen column names, from RaumText to HauptSchArt, with no trailing tilde.
    ''' </summary>
    Private Sub WriteDefRaum(ByVal writer As System.IO.StreamWriter)
        Const DefaultRaum As String = _
        "RaumText~QM~RaumArt~AbtNr~LehrerKZ~" & _
        "Gebaudeteil~UnterrichtJN~Telefon~ComputerRaumJN~InternetJN~BeamerJN~RaumNr~SchluesselNr~" & _
        "MaxSchulZahl~SchluesselNrEV~SchluesselNrSch~Bemerkung~HauptSchArt"
        writer.WriteLine(DefaultRaum)

    End Sub
    ''' <summary>
    ''' Four names plus a trailing tilde; splitting this line on "~" gives five items, the last one
    ''' empty.
    ''' </summary>
    Private Sub WriteDefAbteil(ByVal writer As System.IO.StreamWriter)
        Const DefaultAbteil As String = "AbtNr~AbtBez~KZAbtLeiter~NameAbtLeiter~"
        writer.WriteLine(DefaultAbteil)

    End Sub
    ''' <summary>
    ''' Nine names, with no separator after VDEPruefgJN.
    ''' </summary>
    Private Sub WriteDefInventar(ByVal writer As System.IO.StreamWriter)
        Const DefaultInventar As String = "InventarID~AbtNr~BeschaffDatum~RaumNr~InventarNr~" & _
        "Gegenstand~Anzahl~Kaufpreis~VDEPruefgJN"
        writer.WriteLine(DefaultInventar)

    End Sub
    ''' <summary>
    ''' Twelve names; the trailing tilde adds an empty thirteenth item when the line is split.
    ''' </summary>
    Private Sub WriteDefFaecher(ByVal writer As System.IO.StreamWriter)
        Const DefaultFaecher As String = "FachKennzeichen~FachName~FachStatistKZ~" & _
        "FachEditLevel~" & _
        "FachKennung~FachStatistFachName~" & _
        "FachUnterrichtJN~FremdspracheJN~Facharten~FachStatReihenfolge~FachBemerkung~" & _
        "FachLehrbereichKZ~"

        writer.WriteLine(DefaultFaecher)

    End Sub
    ''' <summary>
    ''' Twenty-three column names, starting with KL_ORGANISATIONSFORM and ending in a tilde after
    ''' BeiListIgnorJN.
    ''' </summary>
    Private Sub WriteDefKlassen(ByVal writer As System.IO.StreamWriter)
        Const DefaultKlassen As String = _
         "KL_ORGANISATIONSFORM~RaumNr~AbtNr~Folgeklasse~BildungsgangID~TageBuchNR~" & _
         "KLLangBezeichnung~ParaKlassenNr~KlasseJN~IstPlanKlasseJN~PlanKlasseBez~" & _
         "KlassenBemerkung~KlassenAnzUWochen~OberstufeJN~KLLehrerKZ~KLLehrerKZ2~AussenstelleJN~" & _
         "Jahrgang~AktivVon~AktivBis~ES_BSST_ESID~KlassenArt~BeiListIgnorJN~"
        writer.WriteLine(DefaultKlassen)

    End Sub
    ''' <summary>
    ''' Seven names, ending with a tilde after LaufbahnTxt.
    ''' </summary>
    Private Sub WriteDefLaufbahn(ByVal writer As System.IO.StreamWriter)
        Const DefaultLaufbahn As String = _
       "LAUFBAHNID~KLLEHRERKZ~SCHUELERID~KlassenKZ~EintrittKlasse~AustrittKlasse~LaufbahnTxt~"

        writer.WriteLine(DefaultLaufbahn)

    End Sub
    ''' <summary>
    ''' Header for the pupil export, assembled from concatenated literals into one constant that
    ''' ends with a tilde after TeilnAmReligUnt.
    ''' </summary>
    Private Sub WriteDefSchueler(ByVal writer As System.IO.StreamWriter)
        Const DefaultSchueler As String = "KlassenKZ~SchuelerID~Anrede~Schuelername~" & _
        "Namenszusatz~Vorname~Geschlecht~Strasse~HausNr~BlandWohnort~BundLand~Wohnort~Wohnortsteil~PLZ~Bild~" & _
        "NationKZ~Telefon~ProfilESID~HandyNr~Telefax~SchuleMail~NationKZ2~TeilnReligionIn~" & _
        "KonfessKnz~Geburtsort~Sprache1~Sprache2~Sprache3~SprachfoerderJN~Muttersprache~Passwort~" & _
        "FirmaId~BerufsNr~BerufsBezeichng~Berufsfeld~Herkunftsart~EntlassAusSchul~BeginnAusbild~" & _
        "EndeAusbild~AnlageDatum~DeaktivDatum~DatumEinschul~EintrittKlasse~" & _
        "Vorbildung~AngBildAbschlus~EntlassAusSchul~PruefungsDatum~PruefungsNote~PruefungsPunkte~" & _
        "PruefBestandJN~Vertragsbeginn~VorvertragJN~EStatID~ESAdresseID~ESFSFID1~ESFSFID2~ESFSFID3~" & _
        "VorbildArt~VorbildVerbal~Neuanfaenger~SchuelerStatus~BetreuungsUmf~BetreuungsArt~" & _
        "Schulpflicht~PraktikumTage~BenoetigtSonPU~HatSonderPU~PraktikumWochen~ABZeitVerkuerzg~" & _
        "AsylbewerberJN~AussiedlerJN~BaFoegJN~UmschuelerJN~BehinderungJN~ArtBehinderung~" & _
        "PflichtFreiwill~Familienstand~Geburtsname~Geburtsland~SozialEmpfJN~HeimJN~RealschuleJN~" & _
        "LetzteBesKlasse~UnzurDeutschJN~VtNr~ErrBildAbschlus~EinwanderDatum~DatumRelAbmeld~" & _
        "GastschuelerJN~ZugKZ~PrivatEMail~GeburtsKreis~NameBezPers2~VNameBezPers2~StatusBezPers2~" & _
        "StrasseBezugsperson2~HausNrBezugsperson2~PLZBezPers2~OrtBezPers2~TelefonBezPers2~" & _
        "TelefaxBezPers2~MobilTelBezPers2~eMailBezPers2~BundLand~LandOrtBP2~NationKZBP2~" & _
        "AnredeBezPers2~TitelBezPers2~Geburtsdatum~OrtsteilBP2~EStatIDBP2~ESAdresseIDBP2~" & _
        "GeschlBezPers2~BP2SorgeRechtJN~NameBezPers1~VNameBezPers1~StatusBezPers1~" & _
        "StrasseBezugsperson1~HausNrBezugsperson1~PLZBezPers1~OrtBezPers1~" & _
        "TelefonBezPers1~TelefaxBezPers1~MobilTelBezPers1~eMailBezPers1~" & _
        "BundLand~LandOrtBP1~NationKZBP1~AnredeBezPers1~TitelBezPers1~OrtsteilBP1~" & _
        "EStatIDBP1~ESAdresseIDBP1~GeschlBezPers1~BP1SorgeRechtJN~" & _
        "Jahrgang~TeilnAmReligUnt~"

        writer.WriteLine(DefaultSchueler)

    End Sub

    ''' <summary>
    ''' Fourteen names, from LehrerKZ to PESBetreuungsart, with no trailing tilde.
    ''' </summary>
    Private Sub WriteDefStatistik(ByVal writer As System.IO.StreamWriter)
        Const DefaultSTATISTIK As String = _
        "LehrerKZ~PESAbwesenheitsgrund~Erfassungsjahr~VoranfrageJN~" & _
        "Nutzer~AnzahlUntTage~vonDatum~bisDatum~Zeitraum~AbwGrund~DatumAlsZahl~IDXLehrTage~" & _
        "AnzahlderTage~PESBetreuungsart"
        writer.WriteLine(DefaultSTATISTIK)

    End Sub

    ''' <summary>
    ''' Nine names, ending with APT_KW_SPLAN_FACH_KZ and no trailing tilde.
    ''' </summary>
    Private Sub WriteDefKurswahl(ByVal writer As System.IO.StreamWriter)
        Const DefaultKURSWAHL As String = _
         "SchuelerKZ~KW_IST_SCHRIFTL_PRUEFUNG~KW_IST_MUENDL_PRUEFUNG~" & _
         "KW_KURSNUMMER_GESAMT~KW_KURSNUMMER_1_1~KW_KURSNUMMER_1_2~KW_KURSNUMMER_2_1~" & _
         "KW_KURSNUMMER_2_2~" & _
         "APT_KW_SPLAN_FACH_KZ"

        writer.WriteLine(DefaultKURSWAHL)

    End Sub

    ''' <summary>
    ''' Header for the archive export, written as one line that ends with HatSonderPU and no
    ''' trailing tilde; the caller still owns the writer.
    ''' </summary>
    Private Sub WriteDefArchiv(ByVal writer As System.IO.StreamWriter)
        Const DefaultARCHIV As String = _
        "SchuelerId~SchuelerName~Vorname~Geburtsname~Geburtsdatum~Geburtsort~Geburtsland~" & _
        "Geschlecht~" & _
        "Anrede~PLZ~Wohnort~LandWohnort~BlandWohnOrt~KreisWohnort~" & _
        "Bundland~Strasse~Telefon~Telefax~SchuelerStatus~" & _
        "Familienstand~KonfessKnz~Muttersprache~TelefaxBezPers~NationKZ~ABZeitVerkuerzg~" & _
        "AsylbewerberJN~AussiedlerJN~" & _
        "BafoegJN~BehinderungJN~ArtBehinderung~GastschuelerJN~UmschuelerJN~" & _
        "PflichtFreiwill~GeschlBezPers~" & _
        "TitelBezPers~StatusBezPers~NameBezPers~VNameBezPers~MobilTelBezPers~StrasseBezPers~" & _
        "PlzBezPers~OrtBezPers~BemerkBezPers~" & _
        "KlassenKZ~KLLehrerKZ~EintrittKlasse~KlassenGruppe~" & _
        "SchulArtKZ~VzTzBlock~Jahrgang~Sprache1~Sprache2~AnzahlVersStd~VersStdkrank~VersStduentsch~" & _
        "VersStdSonst~Schwerpunkt~AnlageDatum~" & _
        "DatumEinschul~Vorbildung~USCHULID~AngBildAbschlus~" & _
        "EntlassAusSchul~PruefungsDatum~PruefungsNote~PruefungsPunkte~PruefBestandJN~" & _
        "BeginnAusbild~EndeAusbild~VertragsBeginn~VorVertragJN~" & _
        "FirmaId~BerufsNr~BerufsBezeichng~IHK_KAMMER~" & _
        "NationBez~KonfessBez~VorbildBez~UGSchulName~AngBildBez~ErreichtBildBez~" & _
        "Betrieb~ArchivDatum~ErrBildAbschlus~TeilnAmReligUnt~" & _
        "DatumRelAbmeld~BerufsArt~Berufsfeld~TeilnReligionIn~DatUeberwAn~Sprache3~" & _
        "GeschlBezPers2~AnredeBezPers2~" & _
        "StatusBezPers2~" & _
        "NameBezPers2~VNameBezPers2~StrasseBezPers2~" & _
        "PlzBezPers2~OrtBezPers2~MobilTelBezP2~TelefonBezPers2~" & _
        "ZugKZ~Sprachenfolge~NoteDeutsch~NoteMath~NoteEnglisch~" & _
        "DurchHauptfach~GesamtDurchschn~GymTyp~" & _
        "Latinum~LatinumNote~NoteFranz~Graecum~GsEmpfehlungJN~GemBildEmpfJN~PruefBescheidJN~" & _
        "EintrittGrundAm~LetzteKlasseGS~Gym8JN~Gym9JN~" & _
        "BilingualerZug~SchulForm~RealschuleJN~EinwanderDatum~" & _
        "Schulpflicht~BetreuungsArt~BetreuungsUmf~Herkunftsart~" & _
        "BenoetigtSonPU~HatSonderPU"
        writer.WriteLine(DefaultARCHIV)

    End Sub


#End Region


End Class
