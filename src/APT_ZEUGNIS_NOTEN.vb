' Holds the values of one APT_ZEUGNIS_NOTEN row as properties, fills them from a DataRow and
' builds an SQL INSERT text from them. Data comes in through InitFromDataRow, which copies each
' column that is present and not DBNull. It goes out through DBInsertAPT_ZEUGNIS_NOTEN, which
' turns empty optional text into NULL and passes every quoted text through EscapeQuotes. The field
' defaults of empty text and zero are both what a skipped column leaves behind and what the insert
' treats as an absent value.
Imports System.Data.OleDb
Imports System.Data.SqlClient

Public Class APT_ZEUGNIS_NOTEN


#Region "Member"
    ''' <summary>
    ''' These defaults stay in place for any column InitFromDataRow skips; an optional text field
    ''' left empty is later written as NULL, while the two Integer ids and the print order stay 0
    ''' and are written as 0.
    ''' </summary>
    Private _ZNO_ZEUGNIS_NOTEN_ID As Integer = 0
    Private _ZNO_DRUCKFOLGE As Integer = 0
    Private _ZNO_ZEK_ZEUGNIS_KOPF_ID As Integer = 0
    Private _ZNO_FACHNAME As String = ""
    Private _ZNO_FACHNAME_KURZ_BEZ As String = ""
    Private _ZNO_FACHNAME_LANG_BEZ As String = ""
    Private _ZNO_MITARBEIT As String = ""
    Private _ZNO_NOTENWERT As String = ""
    Private _ZNO_NOTENWERT_NUMERISCH As String = ""
    Private _ZNO_NOTENWERT_LANG_BEZ As String = ""
    Private _ZNO_VERHALTEN As String = ""
    Private _ZNO_FACHART As String = ""
    Private _ZNO_KURSART As String = ""
    Private _ZNO_WERTIGKEIT As String = ""
#End Region
#Region "Constructor"
    Public Sub New()

    End Sub
#End Region
#Region "Modul-Methoden"
    Public Overrides Function ToString() As String
        ' Joins subject name and grade with " : ", e.g. FACHNAME "Mathe" and NOTENWERT "2" give
        ' "Mathe : 2".
        Return Me.ZNO_FACHNAME & " : " & Me.ZNO_NOTENWERT.ToString
    End Function
#End Region
#Region "Eigenschaften"
    Public Property ZNO_ZEUGNIS_NOTEN_ID() As Integer
        Get
            Return _ZNO_ZEUGNIS_NOTEN_ID
        End Get
        Set(ByVal value As Integer)
            _ZNO_ZEUGNIS_NOTEN_ID = value
        End Set
    End Property
    Public Property ZNO_DRUCKFOLGE() As Integer
        Get
            Return _ZNO_DRUCKFOLGE
        End Get
        Set(ByVal value As Integer)
            _ZNO_DRUCKFOLGE = value
        End Set
    End Property
    Public Property ZNO_ZEK_ZEUGNIS_KOPF_ID() As Integer
        Get
            Return _ZNO_ZEK_ZEUGNIS_KOPF_ID
        End Get
        Set(ByVal value As Integer)
            _ZNO_ZEK_ZEUGNIS_KOPF_ID = value
        End Set
    End Property
    Public Property ZNO_FACHNAME() As String
        Get
            Return _ZNO_FACHNAME
        End Get
        Set(ByVal value As String)
            _ZNO_FACHNAME = value
        End Set
    End Property
    Public Property ZNO_FACHNAME_KURZ_BEZ() As String
        Get
            Return _ZNO_FACHNAME_KURZ_BEZ
        End Get
        Set(ByVal value As String)
            _ZNO_FACHNAME_KURZ_BEZ = value
        End Set
    End Property
    Public Property ZNO_FACHNAME_LANG_BEZ() As String
        Get
            Return _ZNO_FACHNAME_LANG_BEZ
        End Get
        Set(ByVal value As String)
            _ZNO_FACHNAME_LANG_BEZ = value
        End Set
    End Property
    Public Property ZNO_MITARBEIT() As String
        Get
            Return _ZNO_MITARBEIT
        End Get
        Set(ByVal value As String)
            _ZNO_MITARBEIT = value
        End Set
    End Property
    Public Property ZNO_NOTENWERT() As String
        Get
            Return _ZNO_NOTENWERT
        End Get
        Set(ByVal value As String)
            _ZNO_NOTENWERT = value
        End Set
    End Property
    Public Property ZNO_NOTENWERT_NUMERISCH() As String
        Get
            Return _ZNO_NOTENWERT_NUMERISCH
        End Get
        Set(ByVal value As String)
            _ZNO_NOTENWERT_NUMERISCH = value
        End Set
    End Property
    Public Property ZNO_NOTENWERT_LANG_BEZ() As String
        Get
            Return _ZNO_NOTENWERT_LANG_BEZ
        End Get
        Set(ByVal value As String)
            _ZNO_NOTENWERT_LANG_BEZ = value
        End Set
    End Property
    Public Property ZNO_VERHALTEN() As String
        Get
            Return _ZNO_VERHALTEN
        End Get
        Set(ByVal value As String)
            _ZNO_VERHALTEN = value
        End Set
    End Property
    Public Property ZNO_FACHART() As String
        Get
            Return _ZNO_FACHART
        End Get
        Set(ByVal value As String)
            _ZNO_FACHART = value
        End Set
    End Property
    Public Property ZNO_KURSART() As String
        Get
            Return _ZNO_KURSART
        End Get
        Set(ByVal value As String)
            _ZNO_KURSART = value
        End Set
    End Property
    Public Property ZNO_WERTIGKEIT() As String
        Get
            Return _ZNO_WERTIGKEIT
        End Get
        Set(ByVal value As String)
            _ZNO_WERTIGKEIT = value
        End Set
    End Property
#End Region
#Region "Modul-Methoden"
    ''<summary>Diese Methode überführt den übergebenen Datarow in die Klasseneigenschaften</summary>
    Public Sub InitFromDataRow(ByVal u_DrAPT_ZEUGNIS_NOTEN As DataRow)
        With u_DrAPT_ZEUGNIS_NOTEN
            Try
                ' Each column is read in its own Try, so a missing column or a failed conversion
                ' leaves only that one property at its default and the remaining columns are still
                ' copied; these exceptions are swallowed without any message.
                Try
                    If Not IsDBNull(.Item("ZNO_FACHNAME")) Then Me.ZNO_FACHNAME = CStr(.Item("ZNO_FACHNAME"))
                Catch ex As Exception
                End Try
                Try
                    If Not IsDBNull(.Item("ZNO_FACHNAME_KURZ_BEZ")) Then Me.ZNO_FACHNAME_KURZ_BEZ = CStr(.Item("ZNO_FACHNAME_KURZ_BEZ"))
                Catch ex As Exception
                End Try
                Try
                    If Not IsDBNull(.Item("ZNO_FACHNAME_LANG_BEZ")) Then Me.ZNO_FACHNAME_LANG_BEZ = CStr(.Item("ZNO_FACHNAME_LANG_BEZ"))
                Catch ex As Exception
                End Try
                Try
                    If Not IsDBNull(.Item("ZNO_MITARBEIT")) Then Me.ZNO_MITARBEIT = CStr(.Item("ZNO_MITARBEIT"))
                Catch ex As Exception
                End Try
                Try
                    If Not IsDBNull(.Item("ZNO_NOTENWERT")) Then Me.ZNO_NOTENWERT = CStr(.Item("ZNO_NOTENWERT"))
                Catch ex As Exception
                End Try
                Try
                    If Not IsDBNull(.Item("ZNO_NOTENWERT_LANG_BEZ")) Then Me.ZNO_NOTENWERT_LANG_BEZ = CStr(.Item("ZNO_NOTENWERT_LANG_BEZ"))
                Catch ex As Exception
                End Try
                Try
                    If Not IsDBNull(.Item("ZNO_NOTENWERT_NUMERISCH")) Then Me.ZNO_NOTENWERT_NUMERISCH = CStr(.Item("ZNO_NOTENWERT_NUMERISCH"))
                Catch ex As Exception
                End Try
                Try
                    If Not IsDBNull(.Item("ZNO_VERHALTEN")) Then Me.ZNO_VERHALTEN = CStr(.Item("ZNO_VERHALTEN"))
                Catch ex As Exception
                End Try
                Try
                    ' CInt accepts numbers and numeric text and rounds fractions to the nearest
                    ' even integer, e.g. 12.5 becomes 12; non-numeric text throws, the inner Catch
                    ' swallows it and the id stays 0.
                    If Not IsDBNull(.Item("ZNO_ZEK_ZEUGNIS_KOPF_ID")) Then Me.ZNO_ZEK_ZEUGNIS_KOPF_ID = CInt(.Item("ZNO_ZEK_ZEUGNIS_KOPF_ID"))
                Catch ex As Exception
                End Try
                Try
                    If Not IsDBNull(.Item("ZNO_ZEUGNIS_NOTEN_ID")) Then Me.ZNO_ZEUGNIS_NOTEN_ID = CInt(.Item("ZNO_ZEUGNIS_NOTEN_ID"))
                Catch ex As Exception
                End Try
                Try
                    If Not IsDBNull(.Item("ZNO_DRUCKFOLGE")) Then Me.ZNO_DRUCKFOLGE = CInt(.Item("ZNO_DRUCKFOLGE"))
                Catch ex As Exception
                End Try
                Try
                    If Not IsDBNull(.Item("ZNO_FACHART")) Then Me.ZNO_FACHART = CStr(.Item("ZNO_FACHART"))
                Catch ex As Exception
                End Try
                Try
                    If Not IsDBNull(.Item("ZNO_KURSART")) Then Me.ZNO_KURSART = CStr(.Item("ZNO_KURSART"))
                Catch ex As Exception
                End Try
                Try
                    If Not IsDBNull(.Item("ZNO_WERTIGKEIT")) Then Me.ZNO_WERTIGKEIT = CStr(.Item("ZNO_WERTIGKEIT"))
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' Reached only for exceptions the per-column blocks do not catch; the object keeps
                ' whatever was copied before.
                MessageBox.Show("class APT_ZEUGNIS_NOTEN sub InitFromDataRow" & ex.Message)
            End Try


        End With
    End Sub

    ''' <summary>
    ''' Builds the INSERT text by concatenation; every quoted text value goes through EscapeQuotes so a single
    ''' quote inside it does not end the SQL literal.
    ''' </summary>
    Public Function DBInsertAPT_ZEUGNIS_NOTEN() As Boolean
        Try
            Dim strSQLInsertStatement As String
            Dim dtAPT_ZEUGNIS_NOTEN As DataTable = New DataTable
            Dim strZNO_FACHNAME As String
            Dim strZNO_DRUCKFOLGE As String
            Dim strZNO_FACHNAME_KURZ_BEZ As String
            Dim strZNO_FACHNAME_LANG_BEZ As String
            Dim strZNO_NOTENWERT As String
            Dim strZNO_NOTENWERT_NUMERISCH As String
            Dim strZNO_NOTENWERT_LANG_BEZ As String
            Dim strZNO_FACHART As String
            Dim strZNO_KURSART As String
            Dim strZNO_WERTIGKEIT As String

            ' In VB, comparing with "" also treats Nothing as empty, so both an unset and a blank
            ' value become the bare word NULL; any other value is escaped and wrapped in single
            ' quotes, e.g. A'B becomes 'A''B'.
            If Me.ZNO_FACHART = "" Then
                strZNO_FACHART = "NULL"
            Else
                strZNO_FACHART = "'" & Me.EscapeQuotes(Me.ZNO_FACHART) & "'"
            End If
            If Me.ZNO_KURSART = "" Then
                strZNO_KURSART = "NULL"
            Else
                strZNO_KURSART = "'" & Me.EscapeQuotes(Me.ZNO_KURSART) & "'"
            End If

            Try
                ' ZNO_DRUCKFOLGE is an Integer, so it goes into the statement unquoted as its
                ' digits, e.g. 3 gives 3.
                If Not IsNumeric(Me.ZNO_DRUCKFOLGE) Then
                    strZNO_DRUCKFOLGE = "NULL"
                Else
                    strZNO_DRUCKFOLGE = CStr(Me.ZNO_DRUCKFOLGE)

                End If
            Catch ex As Exception
                strZNO_DRUCKFOLGE = "NULL"
            End Try

            Try
                ' The remaining optional text fields follow the same rule as FACHART and KURSART:
                ' empty or Nothing gives NULL, otherwise a quoted, escaped literal, and the Catch
                ' also falls back to NULL.
                If Me.ZNO_FACHNAME = "" Then
                    strZNO_FACHNAME = "NULL"
                Else
                    strZNO_FACHNAME = "'" & Me.EscapeQuotes(Me.ZNO_FACHNAME) & "'"
                End If
            Catch ex As Exception
                strZNO_FACHNAME = "NULL"
            End Try

            Try
                If Me.ZNO_FACHNAME_KURZ_BEZ = "" Then
                    strZNO_FACHNAME_KURZ_BEZ = "NULL"
                Else
                    strZNO_FACHNAME_KURZ_BEZ = "'" & Me.EscapeQuotes(Me.ZNO_FACHNAME_KURZ_BEZ) & "'"
                End If
            Catch ex As Exception
                strZNO_FACHNAME_KURZ_BEZ = "NULL"
            End Try

            Try
                If Me.ZNO_FACHNAME_LANG_BEZ = "" Then
                    strZNO_FACHNAME_LANG_BEZ = "NULL"
                Else
                    strZNO_FACHNAME_LANG_BEZ = "'" & Me.EscapeQuotes(Me.ZNO_FACHNAME_LANG_BEZ) & "'"
                End If
            Catch ex As Exception
                strZNO_FACHNAME_LANG_BEZ = "NULL"
            End Try

            Try
                If Me.ZNO_NOTENWERT = "" Then
                    strZNO_NOTENWERT = "NULL"
                Else
                    strZNO_NOTENWERT = "'" & Me.EscapeQuotes(Me.ZNO_NOTENWERT) & "'"
                End If
            Catch ex As Exception
                strZNO_NOTENWERT = "NULL"
            End Try

            Try
                If Me.ZNO_NOTENWERT_LANG_BEZ = "" Then
                    strZNO_NOTENWERT_LANG_BEZ = "NULL"
                Else
                    strZNO_NOTENWERT_LANG_BEZ = "'" & Me.EscapeQuotes(Me.ZNO_NOTENWERT_LANG_BEZ) & "'"
                End If
            Catch ex As Exception
                strZNO_NOTENWERT_LANG_BEZ = "NULL"
            End Try
            Try
                If Me.ZNO_NOTENWERT_NUMERISCH = "" Then
                    strZNO_NOTENWERT_NUMERISCH = "NULL"
                Else
                    ' The numeric grade is held as text, so it is quoted like the other text
                    ' values, e.g. 2 becomes '2'.
                    strZNO_NOTENWERT_NUMERISCH = "'" & Me.EscapeQuotes(Me.ZNO_NOTENWERT_NUMERISCH) & "'"
                End If
            Catch ex As Exception
                strZNO_NOTENWERT_NUMERISCH = "NULL"
            End Try

            Try
                If Me.ZNO_WERTIGKEIT = "" Then
                    strZNO_WERTIGKEIT = "NULL"
                Else
                    strZNO_WERTIGKEIT = "'" & Me.EscapeQuotes(Me.ZNO_WERTIGKEIT) & "'"
                End If
            Catch ex As Exception
                strZNO_WERTIGKEIT = "NULL"
            End Try

            ' The column list and the VALUES list match by position only, so adding or moving a
            ' column needs the same change in both. ZNO_ZEK_ZEUGNIS_KOPF_ID is written unquoted as
            ' its Integer digits. ZNO_MITARBEIT and ZNO_VERHALTEN are always quoted, so an empty
            ' value becomes the literal '' rather than NULL.
            strSQLInsertStatement = "INSERT INTO APT_ZEUGNIS_NOTEN(ZNO_FACHNAME_KURZ_BEZ,ZNO_FACHNAME_LANG_BEZ,ZNO_NOTENWERT_LANG_BEZ,ZNO_NOTENWERT_NUMERISCH,ZNO_WERTIGKEIT,ZNO_DRUCKFOLGE, ZNO_ZEK_ZEUGNIS_KOPF_ID, " & _
            "ZNO_FACHNAME, ZNO_MITARBEIT, ZNO_NOTENWERT, ZNO_VERHALTEN,ZNO_KURSART,ZNO_FACHART) " & _
           "VALUES    " & _
            " (" & strZNO_FACHNAME_KURZ_BEZ & ", " & strZNO_FACHNAME_LANG_BEZ & ", " & strZNO_NOTENWERT_LANG_BEZ & ", " & strZNO_NOTENWERT_NUMERISCH & ", " & strZNO_WERTIGKEIT & ", " & strZNO_DRUCKFOLGE & ", " & Me.ZNO_ZEK_ZEUGNIS_KOPF_ID & ", " & strZNO_FACHNAME & ", '" & Me.EscapeQuotes(Me.ZNO_MITARBEIT) & "', " & strZNO_NOTENWERT & ", '" & Me.EscapeQuotes(Me.ZNO_VERHALTEN) & "'," & strZNO_KURSART & ", " & strZNO_FACHART & ")"

            If Not dtAPT_ZEUGNIS_NOTEN.TableName = "Fehler" Then
                Return True
            End If
        Catch ex As Exception
            ' Any exception while the text is built shows this message and falls through to the
            ' Return False below.
            MessageBox.Show("Fehler beim speichern von APT_ZEUGNIS_NOTEN.")
        End Try
        Return False

    End Function
    ''' <summary>
    ''' Doubles every single quote so the value can sit inside an SQL string literal, e.g. It's
    ''' becomes It''s. If Item is Nothing, the Replace call throws and the fixed text in the Catch
    ''' is returned in its place. Item itself is never reassigned, so ByRef leaves the caller's
    ''' variable unchanged.
    ''' </summary>
    Function EscapeQuotes(ByRef Item As String) As String
        'Dient dazu die 'Hochkommas zu ersetzen
        Try
            EscapeQuotes = (Item.Replace("'", "''"))
        Catch ex As Exception
            EscapeQuotes = "fehler bei ca"
        End Try
    End Function
#End Region
End Class
