''' <summary>
''' Holds one certificate record with thirteen backing fields exposed through properties, and tracks
''' edits in a shared dirty flag. Every property setter raises hasChanges. The two Init methods fill
''' the fields from a DataRow, either in the table's own column names or in a second naming scheme,
''' and then clear the flag. The DB methods turn the current field values into SQL text keyed on
''' ZEU_KUERZEL or ZEU_ZEUGNIS_ID, with EscapeQuotes doubling apostrophes in text values.
''' </summary>
Public Class APT_ZEUGNIS
    'diese Klasse ist das Abbild der Gleichnamigen Tabelle in der Datenbank'DAVASUDAT
    Public hasChanges As Boolean

    Private _ZEU_ZEUGNIS_ID As Integer
    Private _ZEU_ZA_ZEUGNIS_ART_ID As Integer
    ''' <summary>
    ''' String fields start as "" so ToString and EscapeQuotes get a non-Nothing value until a
    ''' setter assigns Nothing. Fields that a load skips keep these defaults.
    ''' </summary>
    Private _ZEU_KUERZEL As String = ""
    Private _ZEU_NAME As String = ""
    Private _ZEU_BUNDESLAND As String = ""
    Private _ZEU_SCHULART As String = ""
    ''' <summary>
    ''' There is no initializer, so this holds Date.MinValue until one of the loads or the setter
    ''' assigns a value.
    ''' </summary>
    Private _ZEU_ANLAGEDATUM As Date
    Private _ZEU_NAME_LLDATEI As String = ""
    Private _ZEU_PUNKTESYSTEM_JN As Boolean = False
    Private _ZEU_AN_SCHULE_AKTIV As Boolean = False
    Private _ZEU_TITEL_1 As String = ""
    Private _ZEU_TITEL_2 As String = ""
    Private _ZEU_TITEL_3 As String = ""

    ''' <summary>
    ''' Returns the name through ZEU_NAME.ToString, which throws if ZEU_NAME has been set to
    ''' Nothing.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Me.ZEU_NAME.ToString
    End Function
#Region "Konstruktor"
    Public Sub New()
    End Sub
#End Region
#Region "Properties"
    ''' <summary>
    ''' Every setter in this region writes the field and then marks the object dirty. The order of
    ''' the two steps does not matter because nothing reads hasChanges in between.
    ''' </summary>
    Public Property ZEU_ZEUGNIS_ID() As Integer
        Get
            Return _ZEU_ZEUGNIS_ID
        End Get
        Set(Value As Integer)
            Me._ZEU_ZEUGNIS_ID = Value
            hasChanges = True
        End Set
    End Property
    Public Property ZEU_ZA_ZEUGNIS_ART_ID() As Integer
        Get
            Return _ZEU_ZA_ZEUGNIS_ART_ID
        End Get
        Set(Value As Integer)
            hasChanges = True
            Me._ZEU_ZA_ZEUGNIS_ART_ID = Value
        End Set
    End Property

    Public Property ZEU_KUERZEL() As String
        Get
            Return _ZEU_KUERZEL
        End Get
        Set(Value As String)
            Me._ZEU_KUERZEL = Value
            hasChanges = True
        End Set
    End Property


    Public Property ZEU_NAME() As String
        Get
            Return _ZEU_NAME
        End Get
        Set(Value As String)
            Me._ZEU_NAME = Value
            hasChanges = True
        End Set
    End Property


    Public Property ZEU_BUNDESLAND() As String

        Get
            Return _ZEU_BUNDESLAND
        End Get
        Set(Value As String)
            Me._ZEU_BUNDESLAND = Value
            hasChanges = True
        End Set
    End Property


    Public Property ZEU_SCHULART() As String
        Get
            Return _ZEU_SCHULART
        End Get
        Set(Value As String)
            Me._ZEU_SCHULART = Value
            hasChanges = True
        End Set
    End Property


    Public Property ZEU_ANLAGEDATUM() As Date
        Get
            Return _ZEU_ANLAGEDATUM
        End Get
        Set(Value As Date)
            Me._ZEU_ANLAGEDATUM = Value
            hasChanges = True
        End Set
    End Property


    Public Property ZEU_NAME_LLDATEI() As String
        Get
            Return _ZEU_NAME_LLDATEI
        End Get
        Set(Value As String)
            Me._ZEU_NAME_LLDATEI = Value
            hasChanges = True
        End Set
    End Property


    Public Property ZEU_PUNKTESYSTEM_JN() As Boolean
        Get
            Return _ZEU_PUNKTESYSTEM_JN
        End Get
        Set(Value As Boolean)
            Me._ZEU_PUNKTESYSTEM_JN = Value
            hasChanges = True
        End Set
    End Property


    Public Property ZEU_AN_SCHULE_AKTIV() As Boolean
        Get
            Return _ZEU_AN_SCHULE_AKTIV
        End Get
        Set(Value As Boolean)
            Me._ZEU_AN_SCHULE_AKTIV = Value
            hasChanges = True
        End Set
    End Property


    Public Property ZEU_TITEL_1() As String
        Get
            Return _ZEU_TITEL_1
        End Get
        Set(Value As String)
            Me._ZEU_TITEL_1 = Value
            hasChanges = True
        End Set
    End Property


    Public Property ZEU_TITEL_2() As String
        Get
            Return _ZEU_TITEL_2
        End Get
        Set(Value As String)
            Me._ZEU_TITEL_2 = Value
            hasChanges = True
        End Set
    End Property


    Public Property ZEU_TITEL_3() As String
        Get
            Return _ZEU_TITEL_3
        End Get
        Set(Value As String)
            Me._ZEU_TITEL_3 = Value
            hasChanges = True
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Each column sits in its own Try, so a missing column or an unconvertible value leaves only
    ''' that field unchanged and the load goes on. For example, a DBNull in ZEU_NAME makes CType to
    ''' String throw, so ZEU_NAME keeps "". The outer handler shows a message and returns False.
    ''' </summary>
    Public Function InitFromDataRow(ByVal u_DrAPT_ZEUGNIS As DataRow) As Boolean
        With u_DrAPT_ZEUGNIS
            Try
                Try
                    Me.ZEU_AN_SCHULE_AKTIV = CType(.Item("ZEU_AN_SCHULE_AKTIV"), Boolean)
                Catch ex As Exception
                End Try
                Try
                    Me.ZEU_ANLAGEDATUM = CType(.Item("ZEU_ANLAGEDATUM"), Date)
                Catch ex As Exception
                End Try
                Try
                    Me.ZEU_BUNDESLAND = CType(.Item("ZEU_BUNDESLAND"), String)
                Catch ex As Exception
                End Try
                Try
                    Me.ZEU_KUERZEL = CType(.Item("ZEU_KUERZEL"), String)
                Catch ex As Exception
                End Try
                Try
                    Me.ZEU_NAME = CType(.Item("ZEU_NAME"), String)
                Catch ex As Exception
                End Try
                Try
                    Me.ZEU_NAME_LLDATEI = CType(.Item("ZEU_NAME_LLDATEI"), String)
                Catch ex As Exception
                End Try
                Try
                    Me.ZEU_PUNKTESYSTEM_JN = CType(.Item("ZEU_PUNKTESYSTEM_JN"), Boolean)
                Catch ex As Exception
                End Try
                Try
                    Me.ZEU_SCHULART = CType(.Item("ZEU_SCHULART"), String)
                Catch ex As Exception
                End Try
                Try
                    Me.ZEU_ZA_ZEUGNIS_ART_ID = CType(.Item("ZEU_ZA_ZEUGNIS_ART_ID"), Integer)
                Catch ex As Exception
                End Try
                Try
                    Me.ZEU_ZEUGNIS_ID = CType(.Item("ZEU_ZEUGNIS_ID"), Integer)
                Catch ex As Exception
                End Try
                Try
                    Me.ZEU_TITEL_1 = CType(.Item("ZEU_TITEL_1"), String)
                Catch ex As Exception
                End Try
                Try
                    Me.ZEU_TITEL_2 = CType(.Item("ZEU_TITEL_2"), String)
                Catch ex As Exception
                End Try
                Try
                    Me.ZEU_TITEL_3 = CType(.Item("ZEU_TITEL_3"), String)
                Catch ex As Exception
                End Try
            Catch ex As Exception
                MessageBox.Show("class APT_KLASSE_STT_UKATEGORIE sub InitFromDataRow" & ex.Message)
                Return False
            End Try
            ' The setters above have just set hasChanges to True, so it is cleared here to mark
            ' the freshly loaded object as unchanged.
            Me.hasChanges = False
        End With
        Return True

    End Function
    ''' <summary>
    ''' Maps a row with different column names onto the same fields: ZeugnisNummer goes to
    ''' ZEU_NAME_LLDATEI, ZDruckNr to ZEU_KUERZEL, ZDruckText to ZEU_NAME, Typ to ZEU_SCHULART, and
    ''' Titelzeile1 to 3 to the title fields. Both IDs and both Boolean flags are left untouched. It
    ''' returns True whatever happens.
    ''' </summary>
    Public Function InitFromSPlanDatarow(ByVal u_datarow As DataRow) As Boolean
        With u_datarow
            Try
                Try
                    ' DBNull.ToString yields an empty string, so the "---" fallback appears only
                    ' when the lookup itself throws, as with a missing column.
                    Me.ZEU_NAME_LLDATEI = .Item("ZeugnisNummer").ToString
                Catch ex As Exception
                    Me.ZEU_NAME_LLDATEI = "---"
                End Try
                Try
                    Me.ZEU_ANLAGEDATUM = CType(.Item("Anlagedatum"), Date)
                Catch ex As Exception
                    ' The fallback string has day and month both set to 1, so it parses to the
                    ' first of January 1900 whether the current culture reads day or month first.
                    Me.ZEU_ANLAGEDATUM = CType("01.01.1900", Date)
                End Try
                Try
                    Me.ZEU_BUNDESLAND = CType(.Item("Bundesland"), String)
                Catch ex As Exception
                End Try
                Try
                    Me.ZEU_KUERZEL = CType(.Item("ZDruckNr"), String)
                Catch ex As Exception
                End Try
                Try
                    Me.ZEU_NAME = CType(.Item("ZDruckText"), String)
                Catch ex As Exception
                End Try
                Try
                    Me.ZEU_SCHULART = CType(.Item("Typ"), String)
                Catch ex As Exception
                End Try
                Try
                    Me.ZEU_TITEL_1 = CType(.Item("Titelzeile1"), String)
                Catch ex As Exception
                End Try
                Try
                    Me.ZEU_TITEL_2 = CType(.Item("Titelzeile2"), String)
                Catch ex As Exception
                End Try
                Try
                    Me.ZEU_TITEL_3 = CType(.Item("Titelzeile3"), String)
                Catch ex As Exception
                End Try
                Me.hasChanges = False
            Catch ex As Exception
                MessageBox.Show("class APT_KLASSE_STT_UKATEGORIE sub InitFromDataRow" & ex.Message)
            End Try
        End With
        Return True

    End Function
    ''' <summary>
    ''' Builds a query for rows whose ZEU_KUERZEL matches this object's value. Every path returns
    ''' False.
    ''' </summary>
    Public Function DBInsertAPT_ZEUGNIS() As Boolean
        Try
            Dim basestring As String = "SELECT     ZEU_KUERZEL, ZEU_ZEUGNIS_ID FROM         APT_ZEUGNIS " & _
            "WHERE     (ZEU_KUERZEL = '" & ZEU_KUERZEL & "')"
        Catch ex As Exception
            MessageBox.Show("Fehler beim speichern von Apt_Zeugnis.")
        End Try
        Return False

    End Function
    ''' <summary>
    ''' Writes every field except the key. The WHERE clause selects the row by ZEU_ZEUGNIS_ID, so
    ''' that ID must be loaded first or the text targets ID 0.
    ''' </summary>
    Public Function DBUpdateAPT_ZEUGNIS() As Boolean
        Dim basestring As String
        ' Integer values stay unquoted, and every text value goes through EscapeQuotes.
        basestring = "UPDATE APT_ZEUGNIS SET       ZEU_ZA_ZEUGNIS_ART_ID = " & ZEU_ZA_ZEUGNIS_ART_ID & ", " & _
        "ZEU_KUERZEL = '" & EscapeQuotes(ZEU_KUERZEL) & "', " & _
        "ZEU_NAME = '" & EscapeQuotes(ZEU_NAME) & "', " & _
        "ZEU_BUNDESLAND = '" & EscapeQuotes(ZEU_BUNDESLAND) & "', " & _
        "ZEU_SCHULART = '" & EscapeQuotes(ZEU_SCHULART) & "', " & _
        "ZEU_ANLAGEDATUM = '" & ZEU_ANLAGEDATUM.Month & "." & ZEU_ANLAGEDATUM.Day & "." & ZEU_ANLAGEDATUM.Year & "', " & _
        "ZEU_NAME_LLDATEI = '" & EscapeQuotes(ZEU_NAME_LLDATEI) & "', " & _
        "ZEU_PUNKTESYSTEM_JN = '" & ZEU_PUNKTESYSTEM_JN & "', " & _
        "ZEU_AN_SCHULE_AKTIV = '" & ZEU_AN_SCHULE_AKTIV & "', " & _
        "ZEU_TITEL_1 = '" & EscapeQuotes(ZEU_TITEL_1) & "', ZEU_TITEL_2 = '" & EscapeQuotes(ZEU_TITEL_2) & "', " & _
        "ZEU_TITEL_3 = '" & EscapeQuotes(ZEU_TITEL_3) & "' " & _
        "WHERE (ZEU_ZEUGNIS_ID = " & ZEU_ZEUGNIS_ID & ")"
        ' Clears the dirty flag and reports success once the statement text is built.
        Me.hasChanges = False
        Return True

    End Function
    ''' <summary>
    ''' Builds a delete for the single row matching ZEU_ZEUGNIS_ID and always returns True.
    ''' </summary>
    Public Function DBDeleteAPT_ZEUGNIS() As Boolean

        Dim basestr As String = "DELETE  FROM APT_ZEUGNIS WHERE (ZEU_ZEUGNIS_ID = " & Me.ZEU_ZEUGNIS_ID & ")"
        Return True

    End Function

    ''' <summary>
    ''' Doubles each apostrophe so the text can sit inside a single-quoted SQL literal. For example,
    ''' it's becomes it''s. The parameter is ByRef but is never reassigned.
    ''' </summary>
    Public Function EscapeQuotes(ByRef Item As String) As String
        Try
            EscapeQuotes = Item.Replace("'", "''")
        Catch ex As Exception
            ' A Nothing argument makes Replace throw. The catch then returns this fixed text, and
            ' that text ends up in the SQL in place of the value.
            EscapeQuotes = "fehler bei ca"
        End Try
        ' Returns the function's implicit result variable, which holds the value set in either
        ' branch above.
        Return EscapeQuotes
    End Function

End Class
