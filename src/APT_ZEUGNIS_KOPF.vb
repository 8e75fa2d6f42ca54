''' <summary>
''' Holds one APT_ZEUGNIS_KOPF row as typed properties, loads such rows from ADO.NET DataRows and
''' composes SQL INSERT and UPDATE text for the APT_ZEUGNIS_KOPF table. InitFromDatatable creates
''' one new instance per DataTable row and hands each row to InitFromDataRow, which copies column
''' values into the properties one by one and then clears hasChanges. Every property setter sets
''' hasChanges to True, so after loading the flag reports whether any property was assigned since.
''' DBInsertAPT_ZEUGNIS_KOPF and DBUpdateAPT_ZEUGNIS_KOPF render Booleans as 1 or 0, most empty
''' texts as NULL and other texts as quoted literals passed through EscapeQuotes, then clear
''' hasChanges.
''' </summary>
Public Class APT_ZEUGNIS_KOPF
    ''' <summary>
    ''' Shared change marker for the whole record. The setters write it as haschanges or hasChanges,
    ''' which is the same field because VB identifiers ignore case. It is cleared at the end of
    ''' InitFromDataRow and after each SQL builder finishes composing its statement, so it only
    ''' reports assignments made after the last load or build.
    ''' </summary>
    Public hasChanges As Boolean

    Public Overrides Function ToString() As String

        Return ": " & " "
    End Function

    ''' <summary>
    ''' Key of the record, held as text. It is not in the INSERT column list;
    ''' DBUpdateAPT_ZEUGNIS_KOPF pastes it unquoted after the equals sign of the WHERE clause, so
    ''' the stored text appears in the statement exactly as it is, e.g. 17 gives WHERE
    ''' ZEK_ZEUGNIS_KOPF_ID = 17.
    ''' </summary>
    Private _ZEK_ZEUGNIS_KOPF_ID As String
    ''' <summary>
    ''' Like every property below, the getter only returns the backing field and the setter stores
    ''' the value and then marks the record as changed; no setter validates, trims or converts its
    ''' input.
    ''' </summary>
    Public Property ZEK_ZEUGNIS_KOPF_ID() As String
        Get
            Return _ZEK_ZEUGNIS_KOPF_ID
        End Get
        Set(ByVal value As String)
            _ZEK_ZEUGNIS_KOPF_ID = value
            haschanges = True
        End Set
    End Property
    ''' <summary>
    ''' With no initializer this starts as Nothing. Both builders concatenate it unquoted, and VB
    ''' renders Nothing as an empty string in concatenation.
    ''' </summary>
    Private _ZEK_SCH_SCHUELER_ID As String
    Public Property ZEK_SCH_SCHUELER_ID() As String
        Get
            Return _ZEK_SCH_SCHUELER_ID
        End Get
        Set(ByVal value As String)
            _ZEK_SCH_SCHUELER_ID = value
            haschanges = True
        End Set
    End Property
    ''' <summary>
    ''' ZEK_ZEU_ZEUGNIS_ID and ZEK_ZEJ_ZEUGNIS_JAHRGANG_ID are handled like ZEK_SCH_SCHUELER_ID: no
    ''' initializer, and both builders paste the text unquoted into the statement.
    ''' </summary>
    Private _ZEK_ZEU_ZEUGNIS_ID As String
    Public Property ZEK_ZEU_ZEUGNIS_ID() As String
        Get
            Return _ZEK_ZEU_ZEUGNIS_ID
        End Get
        Set(ByVal value As String)
            _ZEK_ZEU_ZEUGNIS_ID = value
            haschanges = True
        End Set
    End Property
    Private _ZEK_ZEJ_ZEUGNIS_JAHRGANG_ID As String
    Public Property ZEK_ZEJ_ZEUGNIS_JAHRGANG_ID() As String
        Get
            Return _ZEK_ZEJ_ZEUGNIS_JAHRGANG_ID
        End Get
        Set(ByVal value As String)
            _ZEK_ZEJ_ZEUGNIS_JAHRGANG_ID = value
            haschanges = True
        End Set
    End Property
    ''' <summary>
    ''' Dates are kept as text rather than DateTime. Both builders wrap this value in single quotes
    ''' without calling EscapeQuotes and never map it to NULL, so an unset value (Nothing) becomes
    ''' '' in the statement.
    ''' </summary>
    Private _ZEK_KONFERENZ_DATUM As String
    Public Property ZEK_KONFERENZ_DATUM() As String
        Get
            Return _ZEK_KONFERENZ_DATUM
        End Get
        Set(ByVal value As String)
            _ZEK_KONFERENZ_DATUM = value
            haschanges = True
        End Set
    End Property
    ''' <summary>
    ''' Handled exactly like ZEK_KONFERENZ_DATUM in both builders: always quoted, never escaped,
    ''' never NULL.
    ''' </summary>
    Private _ZEK_AUSGABE_DATUM As String
    Public Property ZEK_AUSGABE_DATUM() As String
        Get
            Return _ZEK_AUSGABE_DATUM
        End Get
        Set(ByVal value As String)
            _ZEK_AUSGABE_DATUM = value
            haschanges = True
        End Set
    End Property
    ''' <summary>
    ''' The four absence counters are Integers starting at 0. DBUpdateAPT_ZEUGNIS_KOPF writes them
    ''' as bare digits; in DBInsertAPT_ZEUGNIS_KOPF the formatting differs per counter, as noted at
    ''' the INSERT statement.
    ''' </summary>
    Private _ZEK_VERSAEUMTE_TAGE As Integer = 0
    Public Property ZEK_VERSAEUMTE_TAGE() As Integer
        Get
            Return _ZEK_VERSAEUMTE_TAGE
        End Get
        Set(ByVal value As Integer)
            _ZEK_VERSAEUMTE_TAGE = value
            haschanges = True
        End Set
    End Property
    Private _ZEK_UNENTSCHULDIGTE_TAGE As Integer = 0
    Public Property ZEK_UNENTSCHULDIGTE_TAGE() As Integer
        Get
            Return _ZEK_UNENTSCHULDIGTE_TAGE
        End Get
        Set(ByVal value As Integer)
            _ZEK_UNENTSCHULDIGTE_TAGE = value
            haschanges = True
        End Set
    End Property
    Private _ZEK_VERSAEUMTE_STUNDEN As Integer = 0
    Public Property ZEK_VERSAEUMTE_STUNDEN() As Integer
        Get
            Return _ZEK_VERSAEUMTE_STUNDEN
        End Get
        Set(ByVal value As Integer)
            _ZEK_VERSAEUMTE_STUNDEN = value
            haschanges = True
        End Set
    End Property
    Private _ZEK_UNENTSCHULDIGTE_STUNDEN As Integer = 0
    Public Property ZEK_UNENTSCHULDIGTE_STUNDEN() As Integer
        Get
            Return _ZEK_UNENTSCHULDIGTE_STUNDEN
        End Get
        Set(ByVal value As Integer)
            _ZEK_UNENTSCHULDIGTE_STUNDEN = value
            haschanges = True
        End Set
    End Property
    ''' <summary>
    ''' Flags ending in _JN are Booleans defaulting to False. Both builders convert them to the
    ''' numbers 1 or 0 before concatenation.
    ''' </summary>
    Private _ZEK_VERSETZT_JN As Boolean
    Public Property ZEK_VERSETZT_JN() As Boolean
        Get
            Return _ZEK_VERSETZT_JN
        End Get
        Set(ByVal value As Boolean)
            _ZEK_VERSETZT_JN = value
            haschanges = True
        End Set
    End Property
    ''' <summary>
    ''' Starts as an empty string. DBInsertAPT_ZEUGNIS_KOPF always quotes it without escaping, so
    ''' empty gives '', while DBUpdateAPT_ZEUGNIS_KOPF maps empty to NULL and otherwise escapes and
    ''' quotes it.
    ''' </summary>
    Private _ZEK_DURCHSCHNITTSNOTE As String = ""
    Public Property ZEK_DURCHSCHNITTSNOTE() As String
        Get
            Return _ZEK_DURCHSCHNITTSNOTE
        End Get
        Set(ByVal value As String)
            _ZEK_DURCHSCHNITTSNOTE = value
            haschanges = True
        End Set
    End Property
    ''' <summary>
    ''' Always written as a quoted literal by both builders and never mapped to NULL, so an empty
    ''' value is stored as ''.
    ''' </summary>
    Private _ZEK_ANGELEGT_VON As String = ""
    Public Property ZEK_ANGELEGT_VON() As String
        Get
            Return _ZEK_ANGELEGT_VON
        End Get
        Set(ByVal value As String)
            _ZEK_ANGELEGT_VON = value
            haschanges = True
        End Set
    End Property
    ''' <summary>
    ''' Quoted after EscapeQuotes in both builders and never mapped to NULL; empty text therefore
    ''' becomes '' in both statements.
    ''' </summary>
    Private _ZEK_BERUFSFELD As String = ""
    Public Property ZEK_BERUFSFELD() As String
        Get
            Return _ZEK_BERUFSFELD
        End Get
        Set(ByVal value As String)
            _ZEK_BERUFSFELD = value
            haschanges = True
        End Set
    End Property
    ''' <summary>
    ''' In DBInsertAPT_ZEUGNIS_KOPF this is always escaped and quoted; in DBUpdateAPT_ZEUGNIS_KOPF
    ''' an empty value becomes NULL instead.
    ''' </summary>
    Private _ZEK_SCHWERPUNKT As String = ""
    Public Property ZEK_SCHWERPUNKT() As String
        Get
            Return _ZEK_SCHWERPUNKT
        End Get
        Set(ByVal value As String)
            _ZEK_SCHWERPUNKT = value
            haschanges = True
        End Set
    End Property
    ''' <summary>
    ''' The three remark fields have no initializer and start as Nothing. VB string comparison
    ''' treats Nothing as equal to "", so both builders turn an unset or empty remark into NULL, and
    ''' any other text is escaped and quoted, e.g. O'Neil becomes 'O''Neil'.
    ''' </summary>
    Private _ZEK_ZEUGNIS_BEMERKUNG_1 As String
    Public Property ZEK_ZEUGNIS_BEMERKUNG_1() As String
        Get
            Return _ZEK_ZEUGNIS_BEMERKUNG_1
        End Get
        Set(ByVal value As String)
            _ZEK_ZEUGNIS_BEMERKUNG_1 = value
            haschanges = True
        End Set
    End Property
    Private _ZEK_ZEUGNIS_BEMERKUNG_2 As String
    Public Property ZEK_ZEUGNIS_BEMERKUNG_2() As String
        Get
            Return _ZEK_ZEUGNIS_BEMERKUNG_2
        End Get
        Set(ByVal value As String)
            _ZEK_ZEUGNIS_BEMERKUNG_2 = value
            haschanges = True
        End Set
    End Property
    Private _ZEK_ZEUGNIS_BEMERKUNG_3 As String
    Public Property ZEK_ZEUGNIS_BEMERKUNG_3() As String
        Get
            Return _ZEK_ZEUGNIS_BEMERKUNG_3
        End Get
        Set(ByVal value As String)
            ' This setter raises the flag before storing the value; the outcome matches the other
            ' setters because the two statements are independent assignments.
            haschanges = True
            _ZEK_ZEUGNIS_BEMERKUNG_3 = value
        End Set
    End Property
    ''' <summary>
    ''' Insert always escapes and quotes it, giving '' when empty; update maps empty to NULL.
    ''' </summary>
    Private _ZEK_RELIGIONSTEILNAHME_IN As String = ""
    Public Property ZEK_RELIGIONSTEILNAHME_IN() As String
        Get
            Return _ZEK_RELIGIONSTEILNAHME_IN
        End Get
        Set(ByVal value As String)
            _ZEK_RELIGIONSTEILNAHME_IN = value
            haschanges = True
        End Set
    End Property
    Private _ZEK_PREIS_JN As Boolean
    Public Property ZEK_PREIS_JN() As Boolean
        Get
            Return _ZEK_PREIS_JN
        End Get
        Set(ByVal value As Boolean)
            _ZEK_PREIS_JN = value
            haschanges = True
        End Set
    End Property
    Private _ZEK_BELOBIGUNG_JN As Boolean
    Public Property ZEK_BELOBIGUNG_JN() As Boolean
        Get
            Return _ZEK_BELOBIGUNG_JN
        End Get
        Set(ByVal value As Boolean)
            _ZEK_BELOBIGUNG_JN = value
            haschanges = True
        End Set
    End Property
    Private _ZEK_ABSCHLUSSKLASSE_JN As Boolean
    Public Property ZEK_ABSCHLUSSKLASSE_JN() As Boolean
        Get
            Return _ZEK_ABSCHLUSSKLASSE_JN
        End Get
        Set(ByVal value As Boolean)
            _ZEK_ABSCHLUSSKLASSE_JN = value
            haschanges = True
        End Set
    End Property
    ''' <summary>
    ''' Same split as ZEK_SCHWERPUNKT: always quoted on insert, NULL for empty on update.
    ''' </summary>
    Private _ZEK_THEMA_JAHRESARBEIT As String = ""
    Public Property ZEK_THEMA_JAHRESARBEIT() As String
        Get
            Return _ZEK_THEMA_JAHRESARBEIT
        End Get
        Set(ByVal value As String)
            _ZEK_THEMA_JAHRESARBEIT = value
            haschanges = True
        End Set
    End Property
    Private _ZEK_ABSCHL_HAUPTSCHULE_JN As Boolean
    Public Property ZEK_ABSCHL_HAUPTSCHULE_JN() As Boolean
        Get
            Return _ZEK_ABSCHL_HAUPTSCHULE_JN
        End Get
        Set(ByVal value As Boolean)
            _ZEK_ABSCHL_HAUPTSCHULE_JN = value
            haschanges = True
        End Set
    End Property
    Private _ZEK_ABSCHL_REALSCHULE_JN As Boolean
    Public Property ZEK_ABSCHL_REALSCHULE_JN() As Boolean
        Get
            Return _ZEK_ABSCHL_REALSCHULE_JN
        End Get
        Set(ByVal value As Boolean)
            _ZEK_ABSCHL_REALSCHULE_JN = value
            haschanges = True
        End Set
    End Property
    Private _ZEK_FACHHOCHSCHULREIFE_JN As Boolean
    Public Property ZEK_FACHHOCHSCHULREIFE_JN() As Boolean
        Get
            Return _ZEK_FACHHOCHSCHULREIFE_JN
        End Get
        Set(ByVal value As Boolean)
            _ZEK_FACHHOCHSCHULREIFE_JN = value
            haschanges = True
        End Set
    End Property
    ''' <summary>
    ''' Both builders map an empty value to NULL and otherwise escape and quote it.
    ''' </summary>
    Private _ZEK_KOPFNOTEN_TEXT As String = ""
    Public Property ZEK_KOPFNOTEN_TEXT() As String
        Get
            Return _ZEK_KOPFNOTEN_TEXT
        End Get
        Set(ByVal value As String)
            _ZEK_KOPFNOTEN_TEXT = value
            haschanges = True
        End Set
    End Property
    ''' <summary>
    ''' The SCHULLEITER, LEHRER and PRUEFER groups of BEZEICHNUNG, NAME and TITEL are always quoted
    ''' by DBInsertAPT_ZEUGNIS_KOPF, so empty gives ''; DBUpdateAPT_ZEUGNIS_KOPF maps each empty one
    ''' to NULL. On insert ZEK_LEHRER_BEZEICHNUNG is the only one of the nine quoted without
    ''' EscapeQuotes.
    ''' </summary>
    Private _ZEK_SCHULLEITER_BEZEICHNUNG As String = ""
    Public Property ZEK_SCHULLEITER_BEZEICHNUNG() As String
        Get
            Return _ZEK_SCHULLEITER_BEZEICHNUNG
        End Get
        Set(ByVal value As String)
            _ZEK_SCHULLEITER_BEZEICHNUNG = value
            haschanges = True
        End Set
    End Property
    Private _ZEK_SCHULLEITER_NAME As String = ""
    Public Property ZEK_SCHULLEITER_NAME() As String
        Get
            Return _ZEK_SCHULLEITER_NAME
        End Get
        Set(ByVal value As String)
            _ZEK_SCHULLEITER_NAME = value
            haschanges = True
        End Set
    End Property
    Private _ZEK_SCHULLEITER_TITEL As String = ""
    Public Property ZEK_SCHULLEITER_TITEL() As String
        Get
            Return _ZEK_SCHULLEITER_TITEL
        End Get
        Set(ByVal value As String)
            _ZEK_SCHULLEITER_TITEL = value
            haschanges = True
        End Set
    End Property
    Private _ZEK_LEHRER_BEZEICHNUNG As String = ""
    Public Property ZEK_LEHRER_BEZEICHNUNG() As String
        Get
            Return _ZEK_LEHRER_BEZEICHNUNG
        End Get
        Set(ByVal value As String)
            _ZEK_LEHRER_BEZEICHNUNG = value
            haschanges = True
        End Set
    End Property
    Private _ZEK_LEHRER_NAME As String = ""
    Public Property ZEK_LEHRER_NAME() As String
        Get
            Return _ZEK_LEHRER_NAME
        End Get
        Set(ByVal value As String)
            _ZEK_LEHRER_NAME = value
            haschanges = True
        End Set
    End Property
    Private _ZEK_LEHRER_TITEL As String = ""
    Public Property ZEK_LEHRER_TITEL() As String
        Get
            Return _ZEK_LEHRER_TITEL
        End Get
        Set(ByVal value As String)
            _ZEK_LEHRER_TITEL = value
            haschanges = True
        End Set
    End Property
    Private _ZEK_PRUEFER_BEZEICHNUNG As String = ""
    Public Property ZEK_PRUEFER_BEZEICHNUNG() As String
        Get
            Return _ZEK_PRUEFER_BEZEICHNUNG
        End Get
        Set(ByVal value As String)
            _ZEK_PRUEFER_BEZEICHNUNG = value
            haschanges = True
        End Set
    End Property
    Private _ZEK_PRUEFER_NAME As String = ""
    Public Property ZEK_PRUEFER_NAME() As String
        Get
            Return _ZEK_PRUEFER_NAME
        End Get
        Set(ByVal value As String)
            _ZEK_PRUEFER_NAME = value
            haschanges = True
        End Set
    End Property
    Private _ZEK_PRUEFER_TITEL As String = ""
    Public Property ZEK_PRUEFER_TITEL() As String
        Get
            Return _ZEK_PRUEFER_TITEL
        End Get
        Set(ByVal value As String)
            _ZEK_PRUEFER_TITEL = value
            haschanges = True
        End Set
    End Property
    ''' <summary>
    ''' ZEK_ZEUGNIS_BEILAGE and ZEK_ZEUGNIS_URKUNDE are always escaped and quoted on insert and
    ''' become NULL when empty on update.
    ''' </summary>
    Private _ZEK_ZEUGNIS_BEILAGE As String = ""
    Public Property ZEK_ZEUGNIS_BEILAGE() As String
        Get
            Return _ZEK_ZEUGNIS_BEILAGE
        End Get
        Set(ByVal value As String)
            _ZEK_ZEUGNIS_BEILAGE = value
            haschanges = True
        End Set
    End Property
    Private _ZEK_ZEUGNIS_URKUNDE As String = ""
    Public Property ZEK_ZEUGNIS_URKUNDE() As String
        Get
            Return _ZEK_ZEUGNIS_URKUNDE
        End Get
        Set(ByVal value As String)
            _ZEK_ZEUGNIS_URKUNDE = value
            haschanges = True
        End Set
    End Property

    ''' <summary>
    ''' Always escaped and quoted on insert; on update an empty value becomes NULL.
    ''' </summary>
    Private _ZEK_TEXT_PRAKTIKUM As String = ""
    Public Property ZEK_TEXT_PRAKTIKUM() As String
        Get
            Return _ZEK_TEXT_PRAKTIKUM
        End Get
        Set(ByVal value As String)
            _ZEK_TEXT_PRAKTIKUM = value
            hasChanges = True
        End Set
    End Property
    ''' <summary>
    ''' The four period boundaries are text. Both builders map empty to NULL and otherwise escape
    ''' and quote the text, so a value such as A'B is written as 'A''B'.
    ''' </summary>
    Private _ZEK_BLDG_BEGINN As String = ""
    Public Property ZEK_BLDG_BEGINN() As String
        Get
            Return _ZEK_BLDG_BEGINN
        End Get
        Set(ByVal value As String)
            _ZEK_BLDG_BEGINN = value
            hasChanges = True
        End Set
    End Property
    Private _ZEK_BLDG_ENDE As String = ""
    Public Property ZEK_BLDG_ENDE() As String
        Get
            Return _ZEK_BLDG_ENDE
        End Get
        Set(ByVal value As String)
            _ZEK_BLDG_ENDE = value
            hasChanges = True
        End Set
    End Property
    Private _ZEK_SEMESTER_BEGINN As String = ""
    Public Property ZEK_SEMESTER_BEGINN() As String
        Get
            Return _ZEK_SEMESTER_BEGINN
        End Get
        Set(ByVal value As String)
            _ZEK_SEMESTER_BEGINN = value
            hasChanges = True
        End Set
    End Property
    Private _ZEK_SEMESTER_ENDE As String = ""
    Public Property ZEK_SEMESTER_ENDE() As String
        Get
            Return _ZEK_SEMESTER_ENDE
        End Get
        Set(ByVal value As String)
            _ZEK_SEMESTER_ENDE = value
            hasChanges = True
        End Set
    End Property
  
    ''' <summary>
    ''' ZEK_FORMULAR_3, ZEK_FORMULAR_4 and ZEK_FORMULAR_URKU are mapped to NULL when empty by both
    ''' builders and otherwise escaped and quoted.
    ''' </summary>
    Private _ZEK_FORMULAR_3 As String = ""
    Public Property ZEK_FORMULAR_3() As String
        Get
            Return _ZEK_FORMULAR_3
        End Get
        Set(ByVal value As String)
            _ZEK_FORMULAR_3 = value
            hasChanges = True
        End Set
    End Property
    Private _ZEK_FORMULAR_4 As String = ""
    Public Property ZEK_FORMULAR_4() As String
        Get
            Return _ZEK_FORMULAR_4
        End Get
        Set(ByVal value As String)
            _ZEK_FORMULAR_4 = value
            hasChanges = True
        End Set
    End Property
    Private _ZEK_FORMULAR_URKU As String = ""
    Public Property ZEK_FORMULAR_URKU() As String
        Get
            Return _ZEK_FORMULAR_URKU
        End Get
        Set(ByVal value As String)
            _ZEK_FORMULAR_URKU = value
            hasChanges = True
        End Set
    End Property
    ''' <summary>
    ''' Although declared as String, the three ZEUGNISABSCHLUSS values are treated as numbers by
    ''' DBUpdateAPT_ZEUGNIS_KOPF, which compares them with 0 and writes them unquoted, while
    ''' DBInsertAPT_ZEUGNIS_KOPF quotes them as text or writes NULL when empty.
    ''' </summary>
    Private _ZEK_ZEUGNISABSCHLUSS_1 As String = ""
    Public Property ZEK_ZEUGNISABSCHLUSS_1() As String
        Get
            Return _ZEK_ZEUGNISABSCHLUSS_1
        End Get
        Set(ByVal value As String)
            _ZEK_ZEUGNISABSCHLUSS_1 = value
            hasChanges = True
        End Set
    End Property
    Private _ZEK_ZEUGNISABSCHLUSS_2 As String = ""
    Public Property ZEK_ZEUGNISABSCHLUSS_2() As String
        Get
            Return _ZEK_ZEUGNISABSCHLUSS_2
        End Get
        Set(ByVal value As String)
            _ZEK_ZEUGNISABSCHLUSS_2 = value
            hasChanges = True
        End Set
    End Property
    Private _ZEK_ZEUGNISABSCHLUSS_3 As String = ""
    Public Property ZEK_ZEUGNISABSCHLUSS_3() As String
        Get
            Return _ZEK_ZEUGNISABSCHLUSS_3
        End Get
        Set(ByVal value As String)
            _ZEK_ZEUGNISABSCHLUSS_3 = value
            hasChanges = True
        End Set
    End Property
    ''' <summary>
    ''' Both builders map an empty value to NULL and otherwise escape and quote it, like the period
    ''' boundaries.
    ''' </summary>
    Private _ZEK_EINTRITTSDATUM_KL As String = ""
    Public Property ZEK_EINTRITTSDATUM_KL() As String
        Get
            Return _ZEK_EINTRITTSDATUM_KL
        End Get
        Set(ByVal value As String)
            _ZEK_EINTRITTSDATUM_KL = value
            hasChanges = True
        End Set
    End Property
    ''' <summary>
    ''' ZEK_BD_BERUFSFELD, ZEK_BD_SCHULART and ZEK_BD_SCHULFORM all use the empty-to-NULL mapping in
    ''' both builders.
    ''' </summary>
    Private _ZEK_BD_BERUFSFELD As String = ""
    Public Property ZEK_BD_BERUFSFELD() As String
        Get
            Return _ZEK_BD_BERUFSFELD
        End Get
        Set(ByVal value As String)
            _ZEK_BD_BERUFSFELD = value
            hasChanges = True
        End Set
    End Property
    ''' <summary>
    ''' Empty becomes NULL in both builders; otherwise the escaped text is quoted.
    ''' </summary>
    Private _ZEK_FACHRICHTUNG As String = ""
    Public Property ZEK_FACHRICHTUNG() As String
        Get
            Return _ZEK_FACHRICHTUNG
        End Get
        Set(ByVal value As String)
            _ZEK_FACHRICHTUNG = value
            hasChanges = True
        End Set
    End Property
    Private _ZEK_BD_SCHULART As String = ""
    Public Property ZEK_BD_SCHULART() As String
        Get
            Return _ZEK_BD_SCHULART
        End Get
        Set(ByVal value As String)
            _ZEK_BD_SCHULART = value
            hasChanges = True
        End Set
    End Property
    Private _ZEK_BD_SCHULFORM As String = ""
    Public Property ZEK_BD_SCHULFORM() As String
        Get
            Return _ZEK_BD_SCHULFORM
        End Get
        Set(ByVal value As String)
            _ZEK_BD_SCHULFORM = value
            hasChanges = True
        End Set
    End Property
    ''' <summary>
    ''' This field and the three after it (ZEK_PRAKTIKUMSNOTE, ZEK_SILBEN_KURZSCHNITT,
    ''' ZEK_ANSCHLAEGE_IN_TV) all map empty to NULL in both builders and are otherwise escaped and
    ''' quoted.
    ''' </summary>
    Private _ZEK_BERUFSBEZEICHNUNG_AB As String = ""
    Public Property ZEK_BERUFSBEZEICHNUNG_AB() As String
        Get
            Return _ZEK_BERUFSBEZEICHNUNG_AB
        End Get
        Set(ByVal value As String)
            _ZEK_BERUFSBEZEICHNUNG_AB = value
            hasChanges = True
        End Set
    End Property
    Private _ZEK_PRAKTIKUMSNOTE As String = ""
    Public Property ZEK_PRAKTIKUMSNOTE() As String
        Get
            Return _ZEK_PRAKTIKUMSNOTE
        End Get
        Set(ByVal value As String)
            _ZEK_PRAKTIKUMSNOTE = value
            hasChanges = True
        End Set
    End Property
    Private _ZEK_SILBEN_KURZSCHNITT As String = ""
    Public Property ZEK_SILBEN_KURZSCHNITT() As String
        Get
            Return _ZEK_SILBEN_KURZSCHNITT
        End Get
        Set(ByVal value As String)
            _ZEK_SILBEN_KURZSCHNITT = value
            haschanges = True
        End Set
    End Property
    Private _ZEK_ANSCHLAEGE_IN_TV As String = ""
    Public Property ZEK_ANSCHLAEGE_IN_TV() As String
        Get
            Return _ZEK_ANSCHLAEGE_IN_TV
        End Get
        Set(ByVal value As String)
            _ZEK_ANSCHLAEGE_IN_TV = value
            haschanges = True
        End Set
    End Property
#Region "NEUES ZEUGNISFORMAT"
    ''' <summary>
    ''' The three fields of this region are read first in InitFromDataRow and placed first in both
    ''' SQL column lists; each maps empty to NULL in both builders.
    ''' </summary>
    Private _ZEK_SCHULJAHR_NR As String = ""
    Public Property ZEK_SCHULJAHR_NR() As String
        Get
            Return _ZEK_SCHULJAHR_NR
        End Get
        Set(ByVal value As String)
            _ZEK_SCHULJAHR_NR = value
            haschanges = True
        End Set
    End Property
    Private _ZEK_DURCHSCHNITTSNOTE_STUDIUM As String = ""
    Public Property ZEK_DURCHSCHNITTSNOTE_STUDIUM() As String
        Get
            Return _ZEK_DURCHSCHNITTSNOTE_STUDIUM
        End Get
        Set(ByVal value As String)
            _ZEK_DURCHSCHNITTSNOTE_STUDIUM = value
            haschanges = True
        End Set
    End Property
    Private _ZEK_TEXTBAUSTEIN As String = ""
    Public Property ZEK_TEXTBAUSTEIN() As String
        Get
            Return _ZEK_TEXTBAUSTEIN
        End Get
        Set(ByVal value As String)
            _ZEK_TEXTBAUSTEIN = value
            haschanges = True
        End Set
    End Property

#End Region
    ''' <summary>
    ''' Acts as a factory: it never reads or changes the instance it is called on, so any instance
    ''' can produce the list. Rows are converted in the table's row order; an empty table gives an
    ''' empty list. The Boolean returned by InitFromDataRow is ignored, so an item is added even
    ''' when loading reported False. The table is taken ByRef but never reassigned.
    ''' </summary>
    Public Function InitFromDatatable(ByRef u_DtAPT_ZEUGNIS_KOPF As DataTable) As List(Of APT_ZEUGNIS_KOPF)
        Dim lst As New List(Of APT_ZEUGNIS_KOPF)
        For Each dr As DataRow In u_DtAPT_ZEUGNIS_KOPF.Rows
            ' A separate instance per row, so the returned items share no field values with each
            ' other or with the calling instance.
            Dim item As New APT_ZEUGNIS_KOPF
            ' After this call each item's hasChanges is False, because InitFromDataRow clears it
            ' once all fields are copied.
            item.InitFromDataRow(dr)
            lst.Add(item)
        Next
        Return lst
    End Function
    ''' <summary>
    ''' Copies each known column into its property, every copy in its own Try with an empty catch. A
    ''' missing column, where DataRow.Item throws, or a value that cannot be converted skips only
    ''' that field and leaves its previous value, so one bad column never stops the rest.
    ''' Conversions are VB's implicit ones, so the class relies on loose typing. Returns True unless
    ''' something outside the per-field blocks throws.
    ''' </summary>
    Public Function InitFromDataRow(ByVal u_DrAPT_ZEUGNIS_KOPF As DataRow) As Boolean
        With u_DrAPT_ZEUGNIS_KOPF
            Try
                ' A DBNull cell cannot be converted to String, so the exception is swallowed and
                ' the property keeps its initializer, "" here. Text fields without an initializer,
                ' such as the remarks and the IDs, stay Nothing in the same situation.
                Try
                    Me.ZEK_TEXTBAUSTEIN = .Item("ZEK_TEXTBAUSTEIN")
                Catch ex As Exception

                End Try
                Try
                    Me.ZEK_DURCHSCHNITTSNOTE_STUDIUM = .Item("ZEK_DURCHSCHNITTSNOTE_STUDIUM")
                Catch ex As Exception

                End Try
                Try
                    Me.ZEK_SCHULJAHR_NR = .Item("ZEK_SCHULJAHR_NR")
                Catch ex As Exception

                End Try

                ' Boolean columns convert implicitly: a Boolean cell is taken as is and a numeric
                ' cell becomes True when nonzero, e.g. 1 gives True and 0 gives False. DBNull
                ' throws and leaves the flag at False for a new instance.
                Try
                    Me.ZEK_ABSCHL_HAUPTSCHULE_JN = .Item("ZEK_ABSCHL_HAUPTSCHULE_JN")
                Catch ex As Exception

                End Try
                Try
                    Me.ZEK_ABSCHL_REALSCHULE_JN = .Item("ZEK_ABSCHL_REALSCHULE_JN")
                Catch ex As Exception

                End Try
                Try
                    Me.ZEK_ABSCHLUSSKLASSE_JN = .Item("ZEK_ABSCHLUSSKLASSE_JN")
                Catch ex As Exception

                End Try
                Try
                    Me.ZEK_ANGELEGT_VON = .Item("ZEK_ANGELEGT_VON")
                Catch ex As Exception

                End Try

                ' A date cell is converted to text by VB's implicit conversion, and that text is
                ' what the builders later wrap in quotes unchanged.
                Try
                    Me.ZEK_AUSGABE_DATUM = .Item("ZEK_AUSGABE_DATUM")
                Catch ex As Exception

                End Try
                Try
                    Me.ZEK_BELOBIGUNG_JN = .Item("ZEK_BELOBIGUNG_JN")
                Catch ex As Exception

                End Try
                ' If the cell is DBNull the remark stays Nothing, which both builders later turn
                ' into NULL.
                Try
                    Me.ZEK_ZEUGNIS_BEMERKUNG_1 = .Item("ZEK_ZEUGNIS_BEMERKUNG_1")
                Catch ex As Exception

                End Try
                Try
                    Me.ZEK_ZEUGNIS_BEMERKUNG_2 = .Item("ZEK_ZEUGNIS_BEMERKUNG_2")
                Catch ex As Exception

                End Try
                Try
                    Me.ZEK_ZEUGNIS_BEMERKUNG_3 = .Item("ZEK_ZEUGNIS_BEMERKUNG_3")
                Catch ex As Exception

                End Try

                Try
                    Me.ZEK_BERUFSFELD = .Item("ZEK_BERUFSFELD")
                Catch ex As Exception

                End Try
                Try
                    Me.ZEK_DURCHSCHNITTSNOTE = .Item("ZEK_DURCHSCHNITTSNOTE")
                Catch ex As Exception

                End Try
                Try
                    Me.ZEK_FACHHOCHSCHULREIFE_JN = .Item("ZEK_FACHHOCHSCHULREIFE_JN")
                Catch ex As Exception

                End Try
                Try
                    Me.ZEK_KONFERENZ_DATUM = .Item("ZEK_KONFERENZ_DATUM")
                Catch ex As Exception

                End Try
                Try
                    Me.ZEK_KOPFNOTEN_TEXT = .Item("ZEK_KOPFNOTEN_TEXT")
                Catch ex As Exception

                End Try
                Try
                    Me.ZEK_LEHRER_BEZEICHNUNG = .Item("ZEK_LEHRER_BEZEICHNUNG")
                Catch ex As Exception

                End Try
                Try
                    Me.ZEK_LEHRER_NAME = .Item("ZEK_LEHRER_NAME")
                Catch ex As Exception

                End Try
                Try
                    Me.ZEK_LEHRER_TITEL = .Item("ZEK_LEHRER_TITEL")
                Catch ex As Exception

                End Try
                Try
                    Me.ZEK_PREIS_JN = .Item("ZEK_PREIS_JN")
                Catch ex As Exception

                End Try
                Try
                    Me.ZEK_PRUEFER_BEZEICHNUNG = .Item("ZEK_PRUEFER_BEZEICHNUNG")
                Catch ex As Exception

                End Try
                Try
                    Me.ZEK_PRUEFER_NAME = .Item("ZEK_PRUEFER_NAME")
                Catch ex As Exception

                End Try
                Try
                    Me.ZEK_PRUEFER_TITEL = .Item("ZEK_PRUEFER_TITEL")
                Catch ex As Exception

                End Try
                Try
                    Me.ZEK_RELIGIONSTEILNAHME_IN = .Item("ZEK_RELIGIONSTEILNAHME_IN")
                Catch ex As Exception

                End Try
                Try
                    Me.ZEK_SCHULLEITER_BEZEICHNUNG = .Item("ZEK_SCHULLEITER_BEZEICHNUNG")
                Catch ex As Exception

                End Try
                Try
                    Me.ZEK_SCHULLEITER_NAME = .Item("ZEK_SCHULLEITER_NAME")
                Catch ex As Exception

                End Try
                Try
                    Me.ZEK_SCHULLEITER_TITEL = .Item("ZEK_SCHULLEITER_TITEL")
                Catch ex As Exception

                End Try
                Try
                    Me.ZEK_SCHWERPUNKT = .Item("ZEK_SCHWERPUNKT")
                Catch ex As Exception

                End Try
                Try
                    Me.ZEK_FACHRICHTUNG = .Item("ZEK_FACHRICHTUNG")
                Catch ex As Exception

                End Try
                Try
                    Me.ZEK_TEXT_PRAKTIKUM = .Item("ZEK_TEXT_PRAKTIKUM")

                Catch ex As Exception

                End Try
                Try
                    Me.ZEK_THEMA_JAHRESARBEIT = .Item("ZEK_THEMA_JAHRESARBEIT")
                Catch ex As Exception

                End Try
                ' The counters accept a numeric cell or a numeric string, e.g. "12" becomes 12;
                ' DBNull or non-numeric text throws and keeps the current value, 0 for a new
                ' instance.
                Try
                    Me.ZEK_VERSAEUMTE_STUNDEN = .Item("ZEK_VERSAEUMTE_STUNDEN")
                Catch ex As Exception

                End Try
                Try
                    Me.ZEK_UNENTSCHULDIGTE_TAGE = .Item("ZEK_UNENTSCHULDIGTE_TAGE")
                Catch ex As Exception

                End Try
                Try
                    Me.ZEK_UNENTSCHULDIGTE_STUNDEN = .Item("ZEK_UNENTSCHULDIGTE_STUNDEN")
                Catch ex As Exception

                End Try
                Try
                    Me.ZEK_VERSAEUMTE_TAGE = .Item("ZEK_VERSAEUMTE_TAGE")
                Catch ex As Exception

                End Try
                ' Same Boolean conversion rule as the other _JN columns above.
                Try
                    Me.ZEK_VERSETZT_JN = .Item("ZEK_VERSETZT_JN")
                Catch ex As Exception

                End Try
                Try
                    Me.ZEK_ZEJ_ZEUGNIS_JAHRGANG_ID = .Item("ZEK_ZEJ_ZEUGNIS_JAHRGANG_ID")
                Catch ex As Exception

                End Try
                Try
                    Me.ZEK_ZEU_ZEUGNIS_ID = .Item("ZEK_ZEU_ZEUGNIS_ID")
                Catch ex As Exception

                End Try
                Try
                    Me.ZEK_ZEUGNIS_BEILAGE = .Item("ZEK_ZEUGNIS_BEILAGE")
                Catch ex As Exception

                End Try
                Try
                    ' If this column is absent or NULL the key stays Nothing, and
                    ' DBUpdateAPT_ZEUGNIS_KOPF then concatenates it as an empty string.
                    Me.ZEK_ZEUGNIS_KOPF_ID = .Item("ZEK_ZEUGNIS_KOPF_ID")
                Catch ex As Exception

                End Try
                Try
                    Me.ZEK_ZEUGNIS_URKUNDE = .Item("ZEK_ZEUGNIS_URKUNDE")
                Catch ex As Exception

                End Try
                Try
                    Me.ZEK_SCH_SCHUELER_ID = .Item("ZEK_SCH_SCHUELER_ID")
                Catch ex As Exception

                End Try
                Try
                    Me.ZEK_BLDG_BEGINN = .Item("ZEK_BLDG_BEGINN")
                Catch ex As Exception

                End Try
                Try
                    Me.ZEK_BLDG_ENDE = .Item("ZEK_BLDG_ENDE")
                Catch ex As Exception

                End Try
                Try
                    Me.ZEK_SEMESTER_BEGINN = .Item("ZEK_SEMESTER_BEGINN")
                Catch ex As Exception

                End Try
                Try
                    Me.ZEK_SEMESTER_ENDE = .Item("ZEK_SEMESTER_ENDE")
                Catch ex As Exception

                End Try

                ' The form and ZEUGNISABSCHLUSS columns are read as text here, whatever numeric
                ' meaning DBUpdateAPT_ZEUGNIS_KOPF later gives them.
                Try
                    Me.ZEK_FORMULAR_3 = .Item("ZEK_FORMULAR_3")
                Catch ex As Exception

                End Try
                Try
                    Me.ZEK_FORMULAR_4 = .Item("ZEK_FORMULAR_4")
                Catch ex As Exception

                End Try
                Try
                    Me.ZEK_FORMULAR_URKU = .Item("ZEK_FORMULAR_URKU")
                Catch ex As Exception

                End Try
                Try
                    Me.ZEK_ZEUGNISABSCHLUSS_1 = .Item("ZEK_ZEUGNISABSCHLUSS_1")
                Catch ex As Exception

                End Try
                Try
                    Me.ZEK_ZEUGNISABSCHLUSS_2 = .Item("ZEK_ZEUGNISABSCHLUSS_2")
                Catch ex As Exception

                End Try
                Try
                    Me.ZEK_ZEUGNISABSCHLUSS_3 = .Item("ZEK_ZEUGNISABSCHLUSS_3")
                Catch ex As Exception

                End Try
                Try
                    Me.ZEK_EINTRITTSDATUM_KL = .Item("ZEK_EINTRITTSDATUM_KL")
                Catch ex As Exception

                End Try
                Try
                    Me.ZEK_BD_BERUFSFELD = .Item("ZEK_BD_BERUFSFELD")
                Catch ex As Exception

                End Try
                Try
                    Me.ZEK_BD_SCHULART = .Item("ZEK_BD_SCHULART")
                Catch ex As Exception

                End Try
                Try
                    Me.ZEK_BD_SCHULFORM = .Item("ZEK_BD_SCHULFORM")
                Catch ex As Exception

                End Try

                Try
                    Me.ZEK_BERUFSBEZEICHNUNG_AB = .Item("ZEK_BERUFSBEZEICHNUNG_AB")
                Catch ex As Exception

                End Try
                Try
                    Me.ZEK_PRAKTIKUMSNOTE = .Item("ZEK_PRAKTIKUMSNOTE")
                Catch ex As Exception

                End Try
                Try
                    Me.ZEK_SILBEN_KURZSCHNITT = .Item("ZEK_SILBEN_KURZSCHNITT")
                Catch ex As Exception

                End Try
                Try
                    Me.ZEK_ANSCHLAEGE_IN_TV = .Item("ZEK_ANSCHLAEGE_IN_TV")
                Catch ex As Exception

                End Try

                ' Must come after all copies: every assignment above went through a setter that
                ' raised the flag, so without this reset a freshly loaded record would report
                ' changes.
                Me.hasChanges = False

            Catch ex As Exception
                ' Only exceptions raised outside the per-field blocks reach here; the message is
                ' shown to the user, False is returned, and the fields already copied keep their
                ' new values with hasChanges still True.
                MessageBox.Show("class APT_KLASSE_STT_UKATEGORIE sub InitFromDataRow" & ex.Message)
                Return False
            End Try
        End With
        ' True means no exception escaped the inner blocks, not that every column was present or
        ' converted.
        Return True

    End Function
    ''' <summary>
    ''' Doubles every single quote so the text can sit inside a SQL string literal: It's becomes
    ''' It''s, and the callers' surrounding quotes make 'It''s'. Item is ByRef, so when a property
    ''' is passed VB copies its value in and writes it back through the setter after the call; that
    ''' write-back raises hasChanges, which each builder clears at its end. Integer properties
    ''' passed here are converted to text on the way in and back to Integer on the way out.
    ''' </summary>
    Public Function EscapeQuotes(ByRef Item As String) As String
        Try
            ' Replace leaves text without quotes unchanged, e.g. 4 stays 4, which is why the
            ' insert can pass the Integer counters through here and write them bare.
            Return Item.Replace("'", "''")
        Catch ex As Exception
            ' Reached when Item is Nothing, because Replace is then called on no object; the fixed
            ' text fehler bei ca is returned and the caller embeds it in the statement like any
            ' other value.
            Return "fehler bei ca"
        End Try
    End Function
    ''' <summary>
    ''' Turns every property into SQL literal text and concatenates an INSERT with an explicit
    ''' column list into STR_SQL, then clears hasChanges and returns True. VALUES are positional, so
    ''' a new column must be added to the list and to the values at the same position.
    ''' ZEK_ZEUGNIS_KOPF_ID is not inserted. Any exception while formatting returns False.
    ''' </summary>
    Public Function DBInsertAPT_ZEUGNIS_KOPF() As Boolean
        Try
            ' Concatenating a Boolean in VB yields the words True or False, so each flag is first
            ' turned into an Int16 of 1 or 0 and the statement receives a numeric literal.
            Dim ZEK_ABSCHL_HAUPTSCHULE_JNH As Int16
            If Me.ZEK_ABSCHL_HAUPTSCHULE_JN = True Then
                ZEK_ABSCHL_HAUPTSCHULE_JNH = 1
            Else
                ZEK_ABSCHL_HAUPTSCHULE_JNH = 0
            End If
            Dim ZEK_ABSCHL_REALSCHULE_JNH As Int16
            If Me.ZEK_ABSCHL_REALSCHULE_JN = True Then
                ZEK_ABSCHL_REALSCHULE_JNH = 1
            Else
                ZEK_ABSCHL_REALSCHULE_JNH = 0
            End If
            Dim ZEK_ABSCHLUSSKLASSE_JNH As Int16
            If Me.ZEK_ABSCHLUSSKLASSE_JN = True Then
                ZEK_ABSCHLUSSKLASSE_JNH = 1
            Else
                ZEK_ABSCHLUSSKLASSE_JNH = 0
            End If
            Dim ZEK_BELOBIGUNG_JNH As Int16
            If Me.ZEK_BELOBIGUNG_JN = True Then
                ZEK_BELOBIGUNG_JNH = 1
            Else
                ZEK_BELOBIGUNG_JNH = 0
            End If
            Dim ZEK_FACHHOCHSCHULREIFE_JNH As Int16
            If Me.ZEK_FACHHOCHSCHULREIFE_JN = True Then
                ZEK_FACHHOCHSCHULREIFE_JNH = 1
            Else
                ZEK_FACHHOCHSCHULREIFE_JNH = 0
            End If
            Dim ZEK_VERSETZT_JNH As Int16
            If Me.ZEK_VERSETZT_JN = True Then
                ZEK_VERSETZT_JNH = 1
            Else
                ZEK_VERSETZT_JNH = 0
            End If
            Dim ZEK_PREIS_JNH As Int16
            If Me.ZEK_PREIS_JN = True Then
                ZEK_PREIS_JNH = 1
            Else
                ZEK_PREIS_JNH = 0
            End If
            ' Each optional text becomes the bare keyword NULL when empty or Nothing, otherwise a
            ' quoted escaped literal. The local shares the property's name, so the property must
            ' be read as Me.ZEK_ZEUGNIS_BEMERKUNG_1 here; an unqualified name inside this method
            ' means the local.
            Dim ZEK_ZEUGNIS_BEMERKUNG_1 As String
            If Me.ZEK_ZEUGNIS_BEMERKUNG_1 = "" Then
                ZEK_ZEUGNIS_BEMERKUNG_1 = "NULL"
            Else
                ZEK_ZEUGNIS_BEMERKUNG_1 = "'" & Me.EscapeQuotes(Me.ZEK_ZEUGNIS_BEMERKUNG_1) & "'"
            End If
            Dim ZEK_ZEUGNIS_BEMERKUNG_2 As String
            If Me.ZEK_ZEUGNIS_BEMERKUNG_2 = "" Then
                ZEK_ZEUGNIS_BEMERKUNG_2 = "NULL"
            Else
                ZEK_ZEUGNIS_BEMERKUNG_2 = "'" & Me.EscapeQuotes(Me.ZEK_ZEUGNIS_BEMERKUNG_2) & "'"
            End If
            Dim ZEK_ZEUGNIS_BEMERKUNG_3 As String
            If Me.ZEK_ZEUGNIS_BEMERKUNG_3 = "" Then
                ZEK_ZEUGNIS_BEMERKUNG_3 = "NULL"
            Else
                ZEK_ZEUGNIS_BEMERKUNG_3 = "'" & Me.EscapeQuotes(Me.ZEK_ZEUGNIS_BEMERKUNG_3) & "'"
            End If
            Dim ZEK_BLDG_BEGINN As String
            If Me.ZEK_BLDG_BEGINN = "" Then
                ZEK_BLDG_BEGINN = "NULL"
            Else
                ZEK_BLDG_BEGINN = "'" & Me.EscapeQuotes(Me.ZEK_BLDG_BEGINN) & "'"
            End If
            Dim ZEK_BLDG_ENDE As String
            If Me.ZEK_BLDG_ENDE = "" Then
                ZEK_BLDG_ENDE = "NULL"
            Else
                ZEK_BLDG_ENDE = "'" & Me.EscapeQuotes(Me.ZEK_BLDG_ENDE) & "'"
            End If
            Dim ZEK_SEMESTER_BEGINN As String
            If Me.ZEK_SEMESTER_BEGINN = "" Then
                ZEK_SEMESTER_BEGINN = "NULL"
            Else
                ZEK_SEMESTER_BEGINN = "'" & Me.EscapeQuotes(Me.ZEK_SEMESTER_BEGINN) & "'"
            End If
            Dim ZEK_SEMESTER_ENDE As String
            If Me.ZEK_SEMESTER_ENDE = "" Then
                ZEK_SEMESTER_ENDE = "NULL"
            Else
                ZEK_SEMESTER_ENDE = "'" & Me.EscapeQuotes(Me.ZEK_SEMESTER_ENDE) & "'"
            End If
            Dim ZEK_FORMULAR_3 As String
            If Me.ZEK_FORMULAR_3 = "" Then
                ZEK_FORMULAR_3 = "NULL"
            Else
                ZEK_FORMULAR_3 = "'" & Me.EscapeQuotes(Me.ZEK_FORMULAR_3) & "'"
            End If
            Dim ZEK_FORMULAR_4 As String
            If Me.ZEK_FORMULAR_4 = "" Then
                ZEK_FORMULAR_4 = "NULL"
            Else
                ZEK_FORMULAR_4 = "'" & Me.EscapeQuotes(Me.ZEK_FORMULAR_4) & "'"
            End If
            Dim ZEK_FORMULAR_URKU As String
            If Me.ZEK_FORMULAR_URKU = "" Then
                ZEK_FORMULAR_URKU = "NULL"
            Else
                ZEK_FORMULAR_URKU = "'" & Me.EscapeQuotes(Me.ZEK_FORMULAR_URKU) & "'"
            End If
            ' On insert the three ZEUGNISABSCHLUSS values are quoted as text, e.g. 3 becomes '3',
            ' unlike the numeric handling in DBUpdateAPT_ZEUGNIS_KOPF.
            Dim ZEK_ZEUGNISABSCHLUSS_1 As String
            If Me.ZEK_ZEUGNISABSCHLUSS_1 = "" Then
                ZEK_ZEUGNISABSCHLUSS_1 = "NULL"
            Else
                ZEK_ZEUGNISABSCHLUSS_1 = "'" & Me.EscapeQuotes(Me.ZEK_ZEUGNISABSCHLUSS_1) & "'"
            End If
            Dim ZEK_ZEUGNISABSCHLUSS_2 As String
            If Me.ZEK_ZEUGNISABSCHLUSS_2 = "" Then
                ZEK_ZEUGNISABSCHLUSS_2 = "NULL"
            Else
                ZEK_ZEUGNISABSCHLUSS_2 = "'" & Me.EscapeQuotes(Me.ZEK_ZEUGNISABSCHLUSS_2) & "'"
            End If
            Dim ZEK_ZEUGNISABSCHLUSS_3 As String
            If Me.ZEK_ZEUGNISABSCHLUSS_3 = "" Then
                ZEK_ZEUGNISABSCHLUSS_3 = "NULL"
            Else
                ZEK_ZEUGNISABSCHLUSS_3 = "'" & Me.EscapeQuotes(Me.ZEK_ZEUGNISABSCHLUSS_3) & "'"
            End If
            Dim ZEK_EINTRITTSDATUM_KL As String
            If Me.ZEK_EINTRITTSDATUM_KL = "" Then
                ZEK_EINTRITTSDATUM_KL = "NULL"
            Else
                ZEK_EINTRITTSDATUM_KL = "'" & Me.EscapeQuotes(Me.ZEK_EINTRITTSDATUM_KL) & "'"
            End If
            Dim ZEK_BD_BERUFSFELD As String
            If Me.ZEK_BD_BERUFSFELD = "" Then
                ZEK_BD_BERUFSFELD = "NULL"
            Else
                ZEK_BD_BERUFSFELD = "'" & Me.EscapeQuotes(Me.ZEK_BD_BERUFSFELD) & "'"
            End If
            Dim ZEK_BD_SCHULART As String
            If Me.ZEK_BD_SCHULART = "" Then
                ZEK_BD_SCHULART = "NULL"
            Else
                ZEK_BD_SCHULART = "'" & Me.EscapeQuotes(Me.ZEK_BD_SCHULART) & "'"
            End If
            Dim ZEK_BD_SCHULFORM As String
            If Me.ZEK_BD_SCHULFORM = "" Then
                ZEK_BD_SCHULFORM = "NULL"
            Else
                ZEK_BD_SCHULFORM = "'" & Me.EscapeQuotes(Me.ZEK_BD_SCHULFORM) & "'"
            End If
            Dim ZEK_BERUFSBEZEICHNUNG_AB As String
            If Me.ZEK_BERUFSBEZEICHNUNG_AB = "" Then
                ZEK_BERUFSBEZEICHNUNG_AB = "NULL"
            Else
                ZEK_BERUFSBEZEICHNUNG_AB = "'" & Me.EscapeQuotes(Me.ZEK_BERUFSBEZEICHNUNG_AB) & "'"
            End If
            Dim ZEK_PRAKTIKUMSNOTE As String
            If Me.ZEK_PRAKTIKUMSNOTE = "" Then
                ZEK_PRAKTIKUMSNOTE = "NULL"
            Else
                ZEK_PRAKTIKUMSNOTE = "'" & Me.EscapeQuotes(Me.ZEK_PRAKTIKUMSNOTE) & "'"
            End If
            Dim ZEK_SILBEN_KURZSCHNITT As String
            If Me.ZEK_SILBEN_KURZSCHNITT = "" Then
                ZEK_SILBEN_KURZSCHNITT = "NULL"
            Else
                ZEK_SILBEN_KURZSCHNITT = "'" & Me.EscapeQuotes(Me.ZEK_SILBEN_KURZSCHNITT) & "'"
            End If
            Dim ZEK_ANSCHLAEGE_IN_TV As String
            If Me.ZEK_ANSCHLAEGE_IN_TV = "" Then
                ZEK_ANSCHLAEGE_IN_TV = "NULL"
            Else
                ZEK_ANSCHLAEGE_IN_TV = "'" & Me.EscapeQuotes(Me.ZEK_ANSCHLAEGE_IN_TV) & "'"
            End If
            Dim ZEK_DURCHSCHNITTSNOTE_STUDIUM As String
            If Me.ZEK_DURCHSCHNITTSNOTE_STUDIUM = "" Then
                ZEK_DURCHSCHNITTSNOTE_STUDIUM = "NULL"
            Else
                ZEK_DURCHSCHNITTSNOTE_STUDIUM = "'" & Me.EscapeQuotes(Me.ZEK_DURCHSCHNITTSNOTE_STUDIUM) & "'"
            End If
            Dim ZEK_SCHULJAHR_NR As String
            If Me.ZEK_SCHULJAHR_NR = "" Then
                ZEK_SCHULJAHR_NR = "NULL"
            Else
                ZEK_SCHULJAHR_NR = "'" & Me.EscapeQuotes(Me.ZEK_SCHULJAHR_NR) & "'"
            End If
            Dim ZEK_FACHRICHTUNG As String
            If Me.ZEK_FACHRICHTUNG = "" Then
                ZEK_FACHRICHTUNG = "NULL"
            Else
                ZEK_FACHRICHTUNG = "'" & Me.EscapeQuotes(Me.ZEK_FACHRICHTUNG) & "'"
            End If
            Dim ZEK_KOPFNOTEN_TEXT As String
            If Me.ZEK_KOPFNOTEN_TEXT = "" Then
                ZEK_KOPFNOTEN_TEXT = "NULL"
            Else
                ZEK_KOPFNOTEN_TEXT = "'" & Me.EscapeQuotes(Me.ZEK_KOPFNOTEN_TEXT) & "'"
            End If
            Dim ZEK_TEXTBAUSTEIN As String
            If Me.ZEK_TEXTBAUSTEIN = "" Then
                ZEK_TEXTBAUSTEIN = "NULL"
            Else
                ZEK_TEXTBAUSTEIN = "'" & Me.EscapeQuotes(Me.ZEK_TEXTBAUSTEIN) & "'"
            End If
            ' Values not pre-mapped above are formatted inline in three ways: the three IDs and
            ' ZEK_VERSAEUMTE_TAGE raw; the two dates, ZEK_DURCHSCHNITTSNOTE and
            ' ZEK_LEHRER_BEZEICHNUNG quoted without escaping; the other texts escaped and quoted,
            ' so these never become NULL. With counters of 4, ZEK_UNENTSCHULDIGTE_STUNDEN is
            ' written as '4' while ZEK_UNENTSCHULDIGTE_TAGE and ZEK_VERSAEUMTE_STUNDEN go through
            ' EscapeQuotes and appear as 4.
            Dim STR_SQL As String = "INSERT INTO APT_ZEUGNIS_KOPF " & _
                                    "(ZEK_TEXTBAUSTEIN,ZEK_FACHRICHTUNG, ZEK_SCHULJAHR_NR,ZEK_DURCHSCHNITTSNOTE_STUDIUM,ZEK_SCH_SCHUELER_ID,ZEK_ZEU_ZEUGNIS_ID, ZEK_ZEJ_ZEUGNIS_JAHRGANG_ID, " & _
                                    "ZEK_ABSCHL_HAUPTSCHULE_JN, ZEK_ABSCHL_REALSCHULE_JN, " & _
                                    "ZEK_ABSCHLUSSKLASSE_JN, ZEK_ANGELEGT_VON, ZEK_AUSGABE_DATUM, " & _
                                    "ZEK_BELOBIGUNG_JN, ZEK_BERUFSFELD, ZEK_DURCHSCHNITTSNOTE, " & _
                                    "ZEK_FACHHOCHSCHULREIFE_JN, ZEK_KONFERENZ_DATUM, ZEK_KOPFNOTEN_TEXT, " & _
                                    "ZEK_LEHRER_BEZEICHNUNG, " & _
                                    " ZEK_LEHRER_NAME, ZEK_LEHRER_TITEL, ZEK_PREIS_JN, ZEK_PRUEFER_BEZEICHNUNG, " & _
                                    "ZEK_PRUEFER_NAME, ZEK_PRUEFER_TITEL, ZEK_RELIGIONSTEILNAHME_IN, " & _
                                    "ZEK_UNENTSCHULDIGTE_STUNDEN, ZEK_SCHULLEITER_BEZEICHNUNG, " & _
                                    "ZEK_SCHULLEITER_NAME, ZEK_SCHULLEITER_TITEL, ZEK_SCHWERPUNKT, " & _
                                    "ZEK_TEXT_PRAKTIKUM, ZEK_THEMA_JAHRESARBEIT, " & _
                                    "ZEK_UNENTSCHULDIGTE_TAGE, ZEK_VERSAEUMTE_STUNDEN, " & _
                                    "ZEK_VERSAEUMTE_TAGE, ZEK_VERSETZT_JN, " & _
                                    "ZEK_ZEUGNIS_BEILAGE, ZEK_ZEUGNIS_URKUNDE, ZEK_ZEUGNIS_BEMERKUNG_1, " & _
                                    "ZEK_ZEUGNIS_BEMERKUNG_2, ZEK_ZEUGNIS_BEMERKUNG_3,ZEK_BLDG_BEGINN,ZEK_BLDG_ENDE,ZEK_SEMESTER_BEGINN,ZEK_SEMESTER_ENDE,ZEK_FORMULAR_3,ZEK_FORMULAR_4,ZEK_FORMULAR_URKU,ZEK_ZEUGNISABSCHLUSS_1,ZEK_ZEUGNISABSCHLUSS_2,ZEK_ZEUGNISABSCHLUSS_3, ZEK_EINTRITTSDATUM_KL,ZEK_BD_BERUFSFELD,ZEK_BD_SCHULART,ZEK_BD_SCHULFORM,ZEK_BERUFSBEZEICHNUNG_AB,ZEK_PRAKTIKUMSNOTE,ZEK_SILBEN_KURZSCHNITT, ZEK_ANSCHLAEGE_IN_TV) VALUES     (" & ZEK_TEXTBAUSTEIN & ", " & ZEK_FACHRICHTUNG & ", " & ZEK_SCHULJAHR_NR & ", " & ZEK_DURCHSCHNITTSNOTE_STUDIUM & ", " & Me.ZEK_SCH_SCHUELER_ID & ", " & Me.ZEK_ZEU_ZEUGNIS_ID & ", " & Me.ZEK_ZEJ_ZEUGNIS_JAHRGANG_ID & ", " & ZEK_ABSCHL_HAUPTSCHULE_JNH & ", " & ZEK_ABSCHL_REALSCHULE_JNH & ", " & ZEK_ABSCHLUSSKLASSE_JNH & ", '" & Me.EscapeQuotes(Me.ZEK_ANGELEGT_VON) & "', '" & Me.ZEK_AUSGABE_DATUM & "', " & ZEK_BELOBIGUNG_JNH & ", '" & Me.EscapeQuotes(Me.ZEK_BERUFSFELD) & "', '" & Me.ZEK_DURCHSCHNITTSNOTE & "', " & ZEK_FACHHOCHSCHULREIFE_JNH & ", '" & Me.ZEK_KONFERENZ_DATUM & "', " & ZEK_KOPFNOTEN_TEXT & ", '" & Me.ZEK_LEHRER_BEZEICHNUNG & "', '" & Me.EscapeQuotes(Me.ZEK_LEHRER_NAME) & "', '" & Me.EscapeQuotes(Me.ZEK_LEHRER_TITEL) & "', " & ZEK_PREIS_JNH & ", '" & Me.EscapeQuotes(Me.ZEK_PRUEFER_BEZEICHNUNG) & "', '" & Me.EscapeQuotes(Me.ZEK_PRUEFER_NAME) & "', '" & Me.EscapeQuotes(Me.ZEK_PRUEFER_TITEL) & "', '" & Me.EscapeQuotes(Me.ZEK_RELIGIONSTEILNAHME_IN) & "', '" & Me.ZEK_UNENTSCHULDIGTE_STUNDEN & "', '" & Me.EscapeQuotes(Me.ZEK_SCHULLEITER_BEZEICHNUNG) & "', '" & Me.EscapeQuotes(Me.ZEK_SCHULLEITER_NAME) & "', '" & Me.EscapeQuotes(Me.ZEK_SCHULLEITER_TITEL) & "', '" & Me.EscapeQuotes(Me.ZEK_SCHWERPUNKT) & "', '" & Me.EscapeQuotes(Me.ZEK_TEXT_PRAKTIKUM) & "', '" & Me.EscapeQuotes(Me.ZEK_THEMA_JAHRESARBEIT) & "', " & Me.EscapeQuotes(Me.ZEK_UNENTSCHULDIGTE_TAGE) & ", " & Me.EscapeQuotes(Me.ZEK_VERSAEUMTE_STUNDEN) & ", " & Me.ZEK_VERSAEUMTE_TAGE & ", " & ZEK_VERSETZT_JNH & ", '" & Me.EscapeQuotes(Me.ZEK_ZEUGNIS_BEILAGE) & "', '" & Me.EscapeQuotes(Me.ZEK_ZEUGNIS_URKUNDE) & "', " & ZEK_ZEUGNIS_BEMERKUNG_1 & ", " & ZEK_ZEUGNIS_BEMERKUNG_2 & ", " & ZEK_ZEUGNIS_BEMERKUNG_3 & ", " & ZEK_BLDG_BEGINN & " ," & ZEK_BLDG_ENDE & " ," & ZEK_SEMESTER_BEGINN & " ," & ZEK_SEMESTER_ENDE & "," & ZEK_FORMULAR_3 & "," & ZEK_FORMULAR_4 & "," & ZEK_FORMULAR_URKU & "," & ZEK_ZEUGNISABSCHLUSS_1 & "," & ZEK_ZEUGNISABSCHLUSS_2 & "," & ZEK_ZEUGNISABSCHLUSS_3 & "," & ZEK_EINTRITTSDATUM_KL & "," & ZEK_BD_BERUFSFELD & "," & ZEK_BD_SCHULART & "," & ZEK_BD_SCHULFORM & "," & ZEK_BERUFSBEZEICHNUNG_AB & "," & ZEK_PRAKTIKUMSNOTE & "," & ZEK_SILBEN_KURZSCHNITT & "," & ZEK_ANSCHLAEGE_IN_TV & ")"
            ' Cleared only after the statement text is complete; this also undoes the flag raised
            ' by the EscapeQuotes write-backs above.
            Me.hasChanges = False
            Return True
        Catch ex As Exception
            ' On any exception the flag is not cleared, so the record keeps reporting changes and
            ' the caller sees False.
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Builds an UPDATE into STR_SQL that sets every column except the key from the current
    ''' properties and selects the row by ZEK_ZEUGNIS_KOPF_ID, then clears hasChanges and returns
    ''' True. There is no outer Try, so an exception while formatting reaches the caller with the
    ''' flag not cleared. Compared with the insert, more text fields map empty to NULL here, and the
    ''' ZEUGNISABSCHLUSS fields are written as bare numbers.
    ''' </summary>
    Public Function DBUpdateAPT_ZEUGNIS_KOPF() As Boolean
        ' As in the insert, each flag is converted to 1 or 0 before concatenation.
        Dim ZEK_ABSCHL_HAUPTSCHULE_JNH As Int16
        If Me.ZEK_ABSCHL_HAUPTSCHULE_JN = True Then
            ZEK_ABSCHL_HAUPTSCHULE_JNH = 1
        Else
            ZEK_ABSCHL_HAUPTSCHULE_JNH = 0
        End If
        Dim ZEK_ABSCHL_REALSCHULE_JNH As Int16
        If Me.ZEK_ABSCHL_REALSCHULE_JN = True Then
            ZEK_ABSCHL_REALSCHULE_JNH = 1
        Else
            ZEK_ABSCHL_REALSCHULE_JNH = 0
        End If
        Dim ZEK_ABSCHLUSSKLASSE_JNH As Int16
        If Me.ZEK_ABSCHLUSSKLASSE_JN = True Then
            ZEK_ABSCHLUSSKLASSE_JNH = 1
        Else
            ZEK_ABSCHLUSSKLASSE_JNH = 0
        End If
        Dim ZEK_BELOBIGUNG_JNH As Int16
        If Me.ZEK_BELOBIGUNG_JN = True Then
            ZEK_BELOBIGUNG_JNH = 1
        Else
            ZEK_BELOBIGUNG_JNH = 0
        End If
        Dim ZEK_FACHHOCHSCHULREIFE_JNH As Int16
        If Me.ZEK_FACHHOCHSCHULREIFE_JN = True Then
            ZEK_FACHHOCHSCHULREIFE_JNH = 1
        Else
            ZEK_FACHHOCHSCHULREIFE_JNH = 0
        End If
        Dim ZEK_VERSETZT_JNH As Int16
        If Me.ZEK_VERSETZT_JN = True Then
            ZEK_VERSETZT_JNH = 1
        Else
            ZEK_VERSETZT_JNH = 0
        End If
        Dim ZEK_PREIS_JNH As Int16
        If Me.ZEK_PREIS_JN = True Then
            ZEK_PREIS_JNH = 1
        Else
            ZEK_PREIS_JNH = 0
        End If
        ' Remarks, period boundaries and form fields follow the same rule as in the insert: NULL
        ' when empty or Nothing, otherwise escaped and quoted.
        Dim ZEK_ZEUGNIS_BEMERKUNG_1 As String
        If Me.ZEK_ZEUGNIS_BEMERKUNG_1 = "" Then
            ZEK_ZEUGNIS_BEMERKUNG_1 = "NULL"
        Else
            ZEK_ZEUGNIS_BEMERKUNG_1 = "'" & Me.EscapeQuotes(Me.ZEK_ZEUGNIS_BEMERKUNG_1) & "'"
        End If
        Dim ZEK_ZEUGNIS_BEMERKUNG_2 As String
        If Me.ZEK_ZEUGNIS_BEMERKUNG_2 = "" Then
            ZEK_ZEUGNIS_BEMERKUNG_2 = "NULL"
        Else
            ZEK_ZEUGNIS_BEMERKUNG_2 = "'" & Me.EscapeQuotes(Me.ZEK_ZEUGNIS_BEMERKUNG_2) & "'"
        End If
        Dim ZEK_ZEUGNIS_BEMERKUNG_3 As String
        If Me.ZEK_ZEUGNIS_BEMERKUNG_3 = "" Then
            ZEK_ZEUGNIS_BEMERKUNG_3 = "NULL"
        Else
            ZEK_ZEUGNIS_BEMERKUNG_3 = "'" & Me.EscapeQuotes(Me.ZEK_ZEUGNIS_BEMERKUNG_3) & "'"
        End If
        Dim ZEK_BLDG_BEGINN As String
        If Me.ZEK_BLDG_BEGINN = "" Then
            ZEK_BLDG_BEGINN = "NULL"
        Else
            ZEK_BLDG_BEGINN = "'" & Me.EscapeQuotes(Me.ZEK_BLDG_BEGINN) & "'"
        End If
        Dim ZEK_BLDG_ENDE As String
        If Me.ZEK_BLDG_ENDE = "" Then
            ZEK_BLDG_ENDE = "NULL"
        Else
            ZEK_BLDG_ENDE = "'" & Me.EscapeQuotes(Me.ZEK_BLDG_ENDE) & "'"
        End If
        Dim ZEK_SEMESTER_BEGINN As String
        If Me.ZEK_SEMESTER_BEGINN = "" Then
            ZEK_SEMESTER_BEGINN = "NULL"
        Else
            ZEK_SEMESTER_BEGINN = "'" & Me.EscapeQuotes(Me.ZEK_SEMESTER_BEGINN) & "'"
        End If
        Dim ZEK_SEMESTER_ENDE As String
        If Me.ZEK_SEMESTER_ENDE = "" Then
            ZEK_SEMESTER_ENDE = "NULL"
        Else
            ZEK_SEMESTER_ENDE = "'" & Me.EscapeQuotes(Me.ZEK_SEMESTER_ENDE) & "'"
        End If
        Dim ZEK_FORMULAR_3 As String
        If Me.ZEK_FORMULAR_3 = "" Then
            ZEK_FORMULAR_3 = "NULL"
        Else
            ZEK_FORMULAR_3 = "'" & Me.EscapeQuotes(Me.ZEK_FORMULAR_3) & "'"
        End If
        Dim ZEK_FORMULAR_4 As String
        If Me.ZEK_FORMULAR_4 = "" Then
            ZEK_FORMULAR_4 = "NULL"
        Else
            ZEK_FORMULAR_4 = "'" & Me.EscapeQuotes(Me.ZEK_FORMULAR_4) & "'"
        End If
        Dim ZEK_FORMULAR_URKU As String
        If Me.ZEK_FORMULAR_URKU = "" Then
            ZEK_FORMULAR_URKU = "NULL"
        Else
            ZEK_FORMULAR_URKU = "'" & Me.EscapeQuotes(Me.ZEK_FORMULAR_URKU) & "'"
        End If
        Dim ZEK_ZEUGNISABSCHLUSS_1 As String
        ' Comparing this String with 0 makes VB convert the text to a number. "0" gives NULL; "3"
        ' passes through EscapeQuotes and is written unquoted as 3; empty or non-numeric text
        ' cannot be converted, so the catch writes NULL. No quotes are added, so any value that
        ' passed the conversion appears as a bare number.
        Try
            If Me.ZEK_ZEUGNISABSCHLUSS_1 = 0 Then
                ZEK_ZEUGNISABSCHLUSS_1 = "NULL"
            Else
                ZEK_ZEUGNISABSCHLUSS_1 = Me.EscapeQuotes(Me.ZEK_ZEUGNISABSCHLUSS_1)
            End If
        Catch ex As Exception
            ZEK_ZEUGNISABSCHLUSS_1 = "NULL"
        End Try

        ' Same numeric rule and fallback to NULL as for ZEK_ZEUGNISABSCHLUSS_1.
        Dim ZEK_ZEUGNISABSCHLUSS_2 As String
        Try
            If Me.ZEK_ZEUGNISABSCHLUSS_2 = 0 Then
                ZEK_ZEUGNISABSCHLUSS_2 = "NULL"
            Else
                ZEK_ZEUGNISABSCHLUSS_2 = Me.EscapeQuotes(Me.ZEK_ZEUGNISABSCHLUSS_2)
            End If
        Catch ex As Exception
            ZEK_ZEUGNISABSCHLUSS_2 = "NULL"
        End Try

        ' Same numeric rule again for the third value.
        Dim ZEK_ZEUGNISABSCHLUSS_3 As String
        Try
            If Me.ZEK_ZEUGNISABSCHLUSS_3 = 0 Then
                ZEK_ZEUGNISABSCHLUSS_3 = "NULL"
            Else
                ZEK_ZEUGNISABSCHLUSS_3 = Me.EscapeQuotes(Me.ZEK_ZEUGNISABSCHLUSS_3)
            End If
        Catch ex As Exception
            ZEK_ZEUGNISABSCHLUSS_3 = "NULL"

        End Try

        ' From here on every remaining text field, including the LEHRER, PRUEFER and SCHULLEITER
        ' groups that the insert always quotes, uses the empty-to-NULL mapping.
        Dim ZEK_EINTRITTSDATUM_KL As String
        If Me.ZEK_EINTRITTSDATUM_KL = "" Then
            ZEK_EINTRITTSDATUM_KL = "NULL"
        Else
            ZEK_EINTRITTSDATUM_KL = "'" & Me.EscapeQuotes(Me.ZEK_EINTRITTSDATUM_KL) & "'"
        End If

        Dim ZEK_BD_BERUFSFELD As String
        If Me.ZEK_BD_BERUFSFELD = "" Then
            ZEK_BD_BERUFSFELD = "NULL"
        Else
            ZEK_BD_BERUFSFELD = "'" & Me.EscapeQuotes(Me.ZEK_BD_BERUFSFELD) & "'"
        End If
        Dim ZEK_BD_SCHULART As String
        If Me.ZEK_BD_SCHULART = "" Then
            ZEK_BD_SCHULART = "NULL"
        Else
            ZEK_BD_SCHULART = "'" & Me.EscapeQuotes(Me.ZEK_BD_SCHULART) & "'"
        End If
        Dim ZEK_BD_SCHULFORM As String
        If Me.ZEK_BD_SCHULFORM = "" Then
            ZEK_BD_SCHULFORM = "NULL"
        Else
            ZEK_BD_SCHULFORM = "'" & Me.EscapeQuotes(Me.ZEK_BD_SCHULFORM) & "'"
        End If
        Dim ZEK_BERUFSBEZEICHNUNG_AB As String
        If Me.ZEK_BERUFSBEZEICHNUNG_AB = "" Then
            ZEK_BERUFSBEZEICHNUNG_AB = "NULL"
        Else
            ZEK_BERUFSBEZEICHNUNG_AB = "'" & Me.EscapeQuotes(Me.ZEK_BERUFSBEZEICHNUNG_AB) & "'"
        End If
        Dim ZEK_PRAKTIKUMSNOTE As String
        If Me.ZEK_PRAKTIKUMSNOTE = "" Then
            ZEK_PRAKTIKUMSNOTE = "NULL"
        Else
            ZEK_PRAKTIKUMSNOTE = "'" & Me.EscapeQuotes(Me.ZEK_PRAKTIKUMSNOTE) & "'"
        End If
        Dim ZEK_SILBEN_KURZSCHNITT As String
        If Me.ZEK_SILBEN_KURZSCHNITT = "" Then
            ZEK_SILBEN_KURZSCHNITT = "NULL"
        Else
            ZEK_SILBEN_KURZSCHNITT = "'" & Me.EscapeQuotes(Me.ZEK_SILBEN_KURZSCHNITT) & "'"
        End If

        Dim ZEK_ANSCHLAEGE_IN_TV As String
        If Me.ZEK_ANSCHLAEGE_IN_TV = "" Then
            ZEK_ANSCHLAEGE_IN_TV = "NULL"
        Else
            ZEK_ANSCHLAEGE_IN_TV = "'" & Me.EscapeQuotes(Me.ZEK_ANSCHLAEGE_IN_TV) & "'"
        End If
        Dim ZEK_PRUEFER_NAME As String
        If Me.ZEK_PRUEFER_NAME = "" Then
            ZEK_PRUEFER_NAME = "NULL"
        Else
            ZEK_PRUEFER_NAME = "'" & Me.EscapeQuotes(Me.ZEK_PRUEFER_NAME) & "'"
        End If
        Dim ZEK_PRUEFER_BEZEICHNUNG As String
        If Me.ZEK_PRUEFER_BEZEICHNUNG = "" Then
            ZEK_PRUEFER_BEZEICHNUNG = "NULL"
        Else
            ZEK_PRUEFER_BEZEICHNUNG = "'" & Me.EscapeQuotes(Me.ZEK_PRUEFER_BEZEICHNUNG) & "'"
        End If
        Dim ZEK_PRUEFER_TITEL As String
        If Me.ZEK_PRUEFER_TITEL = "" Then
            ZEK_PRUEFER_TITEL = "NULL"
        Else
            ZEK_PRUEFER_TITEL = "'" & Me.EscapeQuotes(Me.ZEK_PRUEFER_TITEL) & "'"
        End If
        Dim ZEK_LEHRER_BEZEICHNUNG As String
        If Me.ZEK_LEHRER_BEZEICHNUNG = "" Then
            ZEK_LEHRER_BEZEICHNUNG = "NULL"
        Else
            ZEK_LEHRER_BEZEICHNUNG = "'" & Me.EscapeQuotes(Me.ZEK_LEHRER_BEZEICHNUNG) & "'"
        End If
        Dim ZEK_LEHRER_NAME As String
        If Me.ZEK_LEHRER_NAME = "" Then
            ZEK_LEHRER_NAME = "NULL"
        Else
            ZEK_LEHRER_NAME = "'" & Me.EscapeQuotes(Me.ZEK_LEHRER_NAME) & "'"
        End If
        Dim ZEK_LEHRER_TITEL As String
        If Me.ZEK_LEHRER_TITEL = "" Then
            ZEK_LEHRER_TITEL = "NULL"
        Else
            ZEK_LEHRER_TITEL = "'" & Me.EscapeQuotes(Me.ZEK_LEHRER_TITEL) & "'"
        End If
        ' Here an empty average becomes NULL and other text is escaped, whereas the insert quotes
        ' it unescaped and never writes NULL.
        Dim ZEK_DURCHSCHNITTSNOTE As String
        If Me.ZEK_DURCHSCHNITTSNOTE = "" Then
            ZEK_DURCHSCHNITTSNOTE = "NULL"
        Else
            ZEK_DURCHSCHNITTSNOTE = "'" & Me.EscapeQuotes(Me.ZEK_DURCHSCHNITTSNOTE) & "'"
        End If
        Dim ZEK_KOPFNOTEN_TEXT As String
        If Me.ZEK_KOPFNOTEN_TEXT = "" Then
            ZEK_KOPFNOTEN_TEXT = "NULL"
        Else
            ZEK_KOPFNOTEN_TEXT = "'" & Me.EscapeQuotes(Me.ZEK_KOPFNOTEN_TEXT) & "'"
        End If
        Dim ZEK_RELIGIONSTEILNAHME_IN As String
        If Me.ZEK_RELIGIONSTEILNAHME_IN = "" Then
            ZEK_RELIGIONSTEILNAHME_IN = "NULL"
        Else
            ZEK_RELIGIONSTEILNAHME_IN = "'" & Me.EscapeQuotes(Me.ZEK_RELIGIONSTEILNAHME_IN) & "'"
        End If
        Dim ZEK_SCHULLEITER_BEZEICHNUNG As String
        If Me.ZEK_SCHULLEITER_BEZEICHNUNG = "" Then
            ZEK_SCHULLEITER_BEZEICHNUNG = "NULL"
        Else
            ZEK_SCHULLEITER_BEZEICHNUNG = "'" & Me.EscapeQuotes(Me.ZEK_SCHULLEITER_BEZEICHNUNG) & "'"
        End If
        Dim ZEK_SCHULLEITER_NAME As String
        If Me.ZEK_SCHULLEITER_NAME = "" Then
            ZEK_SCHULLEITER_NAME = "NULL"
        Else
            ZEK_SCHULLEITER_NAME = "'" & Me.EscapeQuotes(Me.ZEK_SCHULLEITER_NAME) & "'"
        End If
        Dim ZEK_SCHULLEITER_TITEL As String
        If Me.ZEK_SCHULLEITER_TITEL = "" Then
            ZEK_SCHULLEITER_TITEL = "NULL"
        Else
            ZEK_SCHULLEITER_TITEL = "'" & Me.EscapeQuotes(Me.ZEK_SCHULLEITER_TITEL) & "'"
        End If
        Dim ZEK_SCHWERPUNKT As String
        If Me.ZEK_SCHWERPUNKT = "" Then
            ZEK_SCHWERPUNKT = "NULL"
        Else
            ZEK_SCHWERPUNKT = "'" & Me.EscapeQuotes(Me.ZEK_SCHWERPUNKT) & "'"
        End If
        Dim ZEK_TEXT_PRAKTIKUM As String
        If Me.ZEK_TEXT_PRAKTIKUM = "" Then
            ZEK_TEXT_PRAKTIKUM = "NULL"
        Else
            ZEK_TEXT_PRAKTIKUM = "'" & Me.EscapeQuotes(Me.ZEK_TEXT_PRAKTIKUM) & "'"
        End If
        Dim ZEK_THEMA_JAHRESARBEIT As String
        If Me.ZEK_THEMA_JAHRESARBEIT = "" Then
            ZEK_THEMA_JAHRESARBEIT = "NULL"
        Else
            ZEK_THEMA_JAHRESARBEIT = "'" & Me.EscapeQuotes(Me.ZEK_THEMA_JAHRESARBEIT) & "'"
        End If
        Dim ZEK_ZEUGNIS_BEILAGE As String
        If Me.ZEK_ZEUGNIS_BEILAGE = "" Then
            ZEK_ZEUGNIS_BEILAGE = "NULL"
        Else
            ZEK_ZEUGNIS_BEILAGE = "'" & Me.EscapeQuotes(Me.ZEK_ZEUGNIS_BEILAGE) & "'"
        End If
        Dim ZEK_ZEUGNIS_URKUNDE As String
        If Me.ZEK_ZEUGNIS_URKUNDE = "" Then
            ZEK_ZEUGNIS_URKUNDE = "NULL"
        Else
            ZEK_ZEUGNIS_URKUNDE = "'" & Me.EscapeQuotes(Me.ZEK_ZEUGNIS_URKUNDE) & "'"
        End If
        Dim ZEK_DURCHSCHNITTSNOTE_STUDIUM As String
        If Me.ZEK_DURCHSCHNITTSNOTE_STUDIUM = "" Then
            ZEK_DURCHSCHNITTSNOTE_STUDIUM = "NULL"
        Else
            ZEK_DURCHSCHNITTSNOTE_STUDIUM = "'" & Me.EscapeQuotes(Me.ZEK_DURCHSCHNITTSNOTE_STUDIUM) & "'"
        End If
        Dim ZEK_SCHULJAHR_NR As String
        If Me.ZEK_SCHULJAHR_NR = "" Then
            ZEK_SCHULJAHR_NR = "NULL"
        Else
            ZEK_SCHULJAHR_NR = "'" & Me.EscapeQuotes(Me.ZEK_SCHULJAHR_NR) & "'"
        End If
        Dim ZEK_FACHRICHTUNG As String
        If Me.ZEK_FACHRICHTUNG = "" Then
            ZEK_FACHRICHTUNG = "NULL"
        Else
            ZEK_FACHRICHTUNG = "'" & Me.EscapeQuotes(Me.ZEK_FACHRICHTUNG) & "'"
        End If
        Dim ZEK_TEXTBAUSTEIN As String
        If Me.ZEK_TEXTBAUSTEIN = "" Then
            ZEK_TEXTBAUSTEIN = "NULL"
        Else
            ZEK_TEXTBAUSTEIN = "'" & Me.EscapeQuotes(Me.ZEK_TEXTBAUSTEIN) & "'"
        End If
        ' Pre-mapped locals go in bare, since each already carries its quotes or the NULL keyword.
        ' The IDs, the four Integer counters and the key are concatenated raw, the counters
        ' rendering as digits. ZEK_ANGELEGT_VON, the two dates and the escaped ZEK_BERUFSFELD are
        ' wrapped in quotes inline and never become NULL. With key 17 the text ends in WHERE
        ' ZEK_ZEUGNIS_KOPF_ID = 17.
        Dim STR_SQL As String = "UPDATE    APT_ZEUGNIS_KOPF SET   " & _
                                "ZEK_TEXTBAUSTEIN =" & ZEK_TEXTBAUSTEIN & ",  " & _
                                "ZEK_FACHRICHTUNG = " & ZEK_FACHRICHTUNG & _
                                ",ZEK_SCHULJAHR_NR = " & ZEK_SCHULJAHR_NR & _
                                ", ZEK_DURCHSCHNITTSNOTE_STUDIUM = " & ZEK_DURCHSCHNITTSNOTE_STUDIUM & _
                                ", ZEK_SCH_SCHUELER_ID = " & Me.ZEK_SCH_SCHUELER_ID & _
                                ", ZEK_ZEU_ZEUGNIS_ID = " & Me.ZEK_ZEU_ZEUGNIS_ID & _
                                ", ZEK_ZEJ_ZEUGNIS_JAHRGANG_ID =" & Me.ZEK_ZEJ_ZEUGNIS_JAHRGANG_ID & _
                                ", ZEK_ABSCHL_HAUPTSCHULE_JN = " & ZEK_ABSCHL_HAUPTSCHULE_JNH & _
                                ",  ZEK_ABSCHL_REALSCHULE_JN = " & ZEK_ABSCHL_REALSCHULE_JNH & _
                                ", ZEK_ABSCHLUSSKLASSE_JN = " & ZEK_ABSCHLUSSKLASSE_JNH & _
                                ", ZEK_ANGELEGT_VON = '" & Me.ZEK_ANGELEGT_VON & _
                                "', ZEK_AUSGABE_DATUM = '" & Me.ZEK_AUSGABE_DATUM & _
                                "',  ZEK_BELOBIGUNG_JN = " & ZEK_BELOBIGUNG_JNH & _
                                ", ZEK_BERUFSFELD = '" & Me.EscapeQuotes(Me.ZEK_BERUFSFELD) & _
                                "', ZEK_DURCHSCHNITTSNOTE = " & ZEK_DURCHSCHNITTSNOTE & _
                                ", ZEK_FACHHOCHSCHULREIFE_JN = " & ZEK_FACHHOCHSCHULREIFE_JNH & _
                                ",  ZEK_KONFERENZ_DATUM = '" & Me.ZEK_KONFERENZ_DATUM & _
                                "', ZEK_KOPFNOTEN_TEXT = " & ZEK_KOPFNOTEN_TEXT & _
                                ", ZEK_LEHRER_BEZEICHNUNG = " & ZEK_LEHRER_BEZEICHNUNG & _
                                ", ZEK_LEHRER_NAME = " & ZEK_LEHRER_NAME & _
                                ",  ZEK_LEHRER_TITEL = " & ZEK_LEHRER_TITEL & _
                                ", ZEK_PREIS_JN = " & ZEK_PREIS_JNH & _
                                ", ZEK_PRUEFER_BEZEICHNUNG = " & ZEK_PRUEFER_BEZEICHNUNG & _
                                ", ZEK_PRUEFER_NAME = " & ZEK_PRUEFER_NAME & _
                                ", ZEK_PRUEFER_TITEL = " & ZEK_PRUEFER_TITEL & _
                                ",  ZEK_RELIGIONSTEILNAHME_IN = " & ZEK_RELIGIONSTEILNAHME_IN & _
                                ", ZEK_UNENTSCHULDIGTE_STUNDEN = " & Me.ZEK_UNENTSCHULDIGTE_STUNDEN & _
                                ", ZEK_SCHULLEITER_BEZEICHNUNG = " & ZEK_SCHULLEITER_BEZEICHNUNG & _
                                ",  ZEK_SCHULLEITER_NAME = " & ZEK_SCHULLEITER_NAME & _
                                ", ZEK_SCHULLEITER_TITEL = " & ZEK_SCHULLEITER_TITEL & _
                                ", ZEK_SCHWERPUNKT = " & ZEK_SCHWERPUNKT & _
                                ", ZEK_TEXT_PRAKTIKUM = " & ZEK_TEXT_PRAKTIKUM & _
                                ",  ZEK_THEMA_JAHRESARBEIT = " & ZEK_THEMA_JAHRESARBEIT & _
                                ", ZEK_UNENTSCHULDIGTE_TAGE = " & Me.ZEK_UNENTSCHULDIGTE_TAGE & _
                                ", ZEK_VERSAEUMTE_STUNDEN = " & Me.ZEK_VERSAEUMTE_STUNDEN & _
                                ", ZEK_VERSAEUMTE_TAGE = " & Me.ZEK_VERSAEUMTE_TAGE & _
                                ", ZEK_VERSETZT_JN = " & ZEK_VERSETZT_JNH & _
                                ", ZEK_ZEUGNIS_BEILAGE = " & ZEK_ZEUGNIS_BEILAGE & _
                                ", ZEK_ZEUGNIS_BEMERKUNG_1 = " & ZEK_ZEUGNIS_BEMERKUNG_1 & _
                                ", ZEK_ZEUGNIS_BEMERKUNG_2 = " & ZEK_ZEUGNIS_BEMERKUNG_2 & _
                                ",  ZEK_ZEUGNIS_BEMERKUNG_3 = " & ZEK_ZEUGNIS_BEMERKUNG_3 & _
                                ", ZEK_ZEUGNIS_URKUNDE = " & ZEK_ZEUGNIS_URKUNDE & _
                                ", ZEK_BLDG_BEGINN = " & ZEK_BLDG_BEGINN & _
                                ",ZEK_BLDG_ENDE = " & ZEK_BLDG_ENDE & _
                                ",ZEK_SEMESTER_BEGINN = " & ZEK_SEMESTER_BEGINN & _
                                ",ZEK_SEMESTER_ENDE = " & ZEK_SEMESTER_ENDE & _
                                ",ZEK_FORMULAR_3 = " & ZEK_FORMULAR_3 & _
                                ",ZEK_FORMULAR_4 = " & ZEK_FORMULAR_4 & _
                                ",ZEK_FORMULAR_URKU = " & ZEK_FORMULAR_URKU & _
                                ",ZEK_ZEUGNISABSCHLUSS_1 = " & ZEK_ZEUGNISABSCHLUSS_1 & _
                                ",ZEK_ZEUGNISABSCHLUSS_2 = " & ZEK_ZEUGNISABSCHLUSS_2 & _
                                ",ZEK_ZEUGNISABSCHLUSS_3 = " & ZEK_ZEUGNISABSCHLUSS_3 & _
                                ",ZEK_EINTRITTSDATUM_KL = " & ZEK_EINTRITTSDATUM_KL & _
                                ", ZEK_BD_BERUFSFELD = " & ZEK_BD_BERUFSFELD & _
                                ", ZEK_BD_SCHULART = " & ZEK_BD_SCHULART & _
                                ",ZEK_BD_SCHULFORM = " & ZEK_BD_SCHULFORM & _
                                ", ZEK_BERUFSBEZEICHNUNG_AB =" & ZEK_BERUFSBEZEICHNUNG_AB & _
                                ", ZEK_PRAKTIKUMSNOTE =" & ZEK_PRAKTIKUMSNOTE & _
                                ",ZEK_SILBEN_KURZSCHNITT =" & ZEK_SILBEN_KURZSCHNITT & _
                                ", ZEK_ANSCHLAEGE_IN_TV =" & ZEK_ANSCHLAEGE_IN_TV & _
                                "     WHERE ZEK_ZEUGNIS_KOPF_ID = " & Me.ZEK_ZEUGNIS_KOPF_ID & ""
        ' Cleared after the statement is composed; this also resets the flag raised by the
        ' EscapeQuotes write-backs on properties above.
        Me.hasChanges = False
        Return True
    End Function
    Public Function DBDeleteAPT_ZEUGNIS_KOPF() As Boolean
        Return True
    End Function

End Class
