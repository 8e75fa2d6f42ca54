''' <summary>
''' Serializable holder for name parts, ID, Titel and Kürzel plus the ArrayList
''' arrLiKlassenDesLehrers, which both constructors create, so it is not Nothing after construction.
''' Titel and Kürzel are never set by a constructor. DarstinLBX joins VorName and Name without a
''' space, and ToString joins them with one.
''' </summary>
<Serializable()> _
Public Class objLehrer
    Inherits System.Object

    Public Name, VorName, ID, Titel, Kürzel As String
    Public arrLiKlassenDesLehrers As ArrayList

    Public Sub New()
        MyBase.New()
        Me.arrLiKlassenDesLehrers = New ArrayList

    End Sub
    Public Sub New(ByVal u_Vorname As String, ByVal u_Name As String, ByVal u_ID As String)
        Me.arrLiKlassenDesLehrers = New ArrayList
        Me.Name = u_Name
        Me.VorName = u_Vorname
        Me.ID = u_ID
    End Sub

    Public ReadOnly Property DarstinLBX() As String
        Get
            Return Me.VorName & Me.Name

        End Get
    End Property

    Public Overrides Function ToString() As String
        Return Me.VorName & " " & Me.Name
    End Function
End Class
