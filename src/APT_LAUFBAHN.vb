' Holds one Laufbahn record: class, teacher and pupil ids, a description, entry and exit dates,
' and a change state in DBZustand. Every property setter reports a real value change to DBZustand,
' so the object tracks whether it is new, unchanged or edited. InitFromDatarow and InitFromSplan
' fill the record from a DataRow with different column names, and both go through those same
' setters. A freshly loaded record therefore stays "neu" until DBZustand is set to "original".
' EscapeQuotes is a shared helper for embedding text in quoted SQL literals.
Option Explicit On 
Option Strict On

Public Class APT_LAUFBAHN

    Private _SCL_LAUFBAHN_ID As Integer
    Private _SCL_KL_KLASSEN_ID As Integer
    Private _SCL_LEH_LEHRER_ID As Integer
    Private _SCL_SCH_SCHUELER_ID As Integer
    Private _SCL_VORGANG_BESCHREIBUNG As String
    Private _SCL_EINTRITT_KLASSE As Date
    Private _SCL_AUSTRITT_KLASSE As Date
    ''' <summary>
    ''' Holds one of "neu", "original" or "geändert"; the DBZustand setter rejects any other value.
    ''' </summary>
    Private _DBZustand As String


    Public Property SCL_LAUFBAHN_ID() As Integer
        Get
            Return _SCL_LAUFBAHN_ID
        End Get
        Set(ByVal value As Integer)
            ' Comparing first means assigning the same value leaves the state alone. A real change
            ' on an "original" record marks it "geändert", while a "neu" record stays "neu" so it
            ' is still treated as unsaved.
            If _SCL_LAUFBAHN_ID <> value Then
                _SCL_LAUFBAHN_ID = value
                If DBZustand <> "neu" Then DBZustand = "geändert"
            End If
        End Set
    End Property    'SCL_LAUFBAHN_ID

    Public Property SCL_KL_KLASSEN_ID() As Integer
        Get
            Return _SCL_KL_KLASSEN_ID
        End Get
        Set(ByVal value As Integer)
            If _SCL_KL_KLASSEN_ID <> value Then
                _SCL_KL_KLASSEN_ID = value
                If DBZustand <> "neu" Then DBZustand = "geändert"
            End If
        End Set
    End Property    'SCL_KL_KLASSEN_ID


    Public Property SCL_LEH_LEHRER_ID() As Integer
        Get
            Return _SCL_LEH_LEHRER_ID
        End Get
        Set(ByVal value As Integer)
            If _SCL_LEH_LEHRER_ID <> value Then
                _SCL_LEH_LEHRER_ID = value
                If DBZustand <> "neu" Then DBZustand = "geändert"
            End If
        End Set
    End Property    'SCL_LEH_LEHRER_ID


    Public Property SCL_SCH_SCHUELER_ID() As Integer
        Get
            Return _SCL_SCH_SCHUELER_ID
        End Get
        Set(ByVal value As Integer)
            If _SCL_SCH_SCHUELER_ID <> value Then
                _SCL_SCH_SCHUELER_ID = value
                If DBZustand <> "neu" Then DBZustand = "geändert"
            End If
        End Set
    End Property    'SCL_SCH_SCHUELER_ID

    Public Property SCL_VORGANG_BESCHREIBUNG() As String
        Get
            Return _SCL_VORGANG_BESCHREIBUNG
        End Get
        Set(ByVal value As String)
            If _SCL_VORGANG_BESCHREIBUNG <> value Then
                _SCL_VORGANG_BESCHREIBUNG = value
                If DBZustand <> "neu" Then DBZustand = "geändert"
            End If
        End Set
    End Property    'SCL_VORGANG_BESCHREIBUNG

    Public Property SCL_EINTRITT_KLASSE() As Date
        Get
            Return _SCL_EINTRITT_KLASSE
        End Get
        Set(ByVal value As Date)
            If _SCL_EINTRITT_KLASSE <> value Then
                _SCL_EINTRITT_KLASSE = value
                If DBZustand <> "neu" Then DBZustand = "geändert"
            End If
        End Set
    End Property    'SCL_EINTRITT_KLASSE

    Public Property SCL_AUSTRITT_KLASSE() As Date
        Get
            Return _SCL_AUSTRITT_KLASSE
        End Get
        Set(ByVal value As Date)
            If _SCL_AUSTRITT_KLASSE <> value Then
                _SCL_AUSTRITT_KLASSE = value
                If DBZustand <> "neu" Then DBZustand = "geändert"
            End If
        End Set
    End Property    'SCL_AUSTRITT_KLASSE

    Public Property DBZustand() As String
        Get
            Return _DBZustand
        End Get
        Set(ByVal value As String)
            ' Any other string, Nothing included, resets the state to "neu" instead of being
            ' stored, so the field never holds an unknown value.
            If value = "neu" Or value = "original" Or value = "geändert" Then
                _DBZustand = value
            Else
                _DBZustand = "neu"
            End If
        End Set
    End Property    'DBZustand

    ''' <summary>
    ''' Every record starts as "neu" with zero ids and an empty description. Both dates start at
    ''' 01.01.1900, the same date the loaders fall back to when a date can't be read.
    ''' </summary>
    Public Sub New()
        _SCL_LAUFBAHN_ID = 0
        _SCL_KL_KLASSEN_ID = 0
        _SCL_LEH_LEHRER_ID = 0
        _SCL_SCH_SCHUELER_ID = 0
        _SCL_VORGANG_BESCHREIBUNG = ""
        _SCL_EINTRITT_KLASSE = CDate("01.01.1900")
        _SCL_AUSTRITT_KLASSE = CDate("01.01.1900")
        _DBZustand = "neu"

    End Sub 'New

    ''' <summary>
    ''' Each column is read in its own Try, so one unreadable or missing column doesn't stop the
    ''' others from loading. Values pass through the setters, so on an "original" record any
    ''' differing value marks it "geändert".
    ''' </summary>
    Public Sub InitFromDatarow(ByVal MyDataRow As DataRow)
        Try
            ' A DBNull or missing column makes the read or CDate throw, so the date falls back to
            ' 01.01.1900.
            SCL_AUSTRITT_KLASSE = CDate(MyDataRow.Item("SCL_AUSTRITT_KLASSE"))
        Catch ex As Exception
            SCL_AUSTRITT_KLASSE = CDate("01.01.1900")
        End Try

        Try
            SCL_EINTRITT_KLASSE = CDate(MyDataRow.Item("SCL_EINTRITT_KLASSE"))
        Catch ex As Exception
            SCL_EINTRITT_KLASSE = CDate("01.01.1900")
        End Try

        ' Unlike the dates, a failed integer read keeps the current value, for example 0 on a
        ' fresh record.
        Try
            SCL_KL_KLASSEN_ID = Convert.ToInt32(MyDataRow.Item("SCL_KL_KLASSEN_ID"))
        Catch ex As Exception
        End Try

        Try
            SCL_LAUFBAHN_ID = Convert.ToInt32(MyDataRow.Item("SCL_LAUFBAHN_ID"))
        Catch ex As Exception
        End Try

        Try
            SCL_LEH_LEHRER_ID = Convert.ToInt32(MyDataRow.Item("SCL_LEH_LEHRER_ID"))
        Catch ex As Exception
        End Try

        Try
            SCL_SCH_SCHUELER_ID = Convert.ToInt32(MyDataRow.Item("SCL_SCH_SCHUELER_ID"))
        Catch ex As Exception
        End Try

        Try
            ' DBNull converts to an empty string here, so the Catch is reached only when the
            ' column itself is missing.
            SCL_VORGANG_BESCHREIBUNG = MyDataRow.Item("SCL_VORGANG_BESCHREIBUNG").ToString
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Reads only the two dates and the description, from EintrittKlasse, AustrittKlasse and
    ''' LaufbahnTxt. The ids keep their values, and the date fallbacks match InitFromDatarow.
    ''' </summary>
    Public Sub InitFromSplan(ByVal MyDataRow As DataRow)
        Try
            SCL_EINTRITT_KLASSE = CDate(MyDataRow.Item("EintrittKlasse"))
        Catch ex As Exception
            SCL_EINTRITT_KLASSE = CDate("01.01.1900")
        End Try

        Try
            SCL_AUSTRITT_KLASSE = CDate(MyDataRow.Item("AustrittKlasse"))
        Catch ex As Exception
            SCL_AUSTRITT_KLASSE = CDate("01.01.1900")
        End Try

        Try
            SCL_VORGANG_BESCHREIBUNG = MyDataRow.Item("LaufbahnTxt").ToString
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Doubles each single quote so the text can sit inside a quoted SQL literal, for example
    ''' O'Neil becomes O''Neil. Nothing yields an empty string.
    ''' </summary>
    Public Shared Function EscapeQuotes(ByVal strToEscape As String) As String
        Dim CleanString As String

        CleanString = ""

        If Not strToEscape Is Nothing Then
            CleanString = strToEscape.Replace("'", "''")
        End If
        Return CleanString
    End Function


End Class
