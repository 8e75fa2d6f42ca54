' Runs a five-step wizard by showing one dialog per step. showVersion opens the form for the
' current step and wires that form's navigator event to GetAClick. GetAClick saves the form's
' entries into the merker fields, then changes the step and sets m_DialogResult and m_Stop. Steps
' 2 and 3 refill their forms from those fields, so entries survive going back.
Imports System.Data.SqlClient

Public Class SteuerungAssistent
    ''' <summary>
    ''' Set True on cancel, or when going forward from step 4.
    ''' </summary>
    Public m_Stop As Boolean = False

    ''' <summary>
    ''' Current step, normally 1 to m_letzerASSi. showVersion picks the dialog from it.
    ''' </summary>
    Private m_int_Aktueller_Assi As Integer = 1

    ''' <summary>
    ''' Form opened by the latest showVersion call, kept so getAssisInformation can read its
    ''' controls.
    ''' </summary>
    Private m_obj_Aktueller_Assi As Object

    Private Const m_letzerASSi As Integer = 5

    Public m_DialogResult As String

    Private m_merkerAssi1 As New merkerAssi1

    ''' <summary>
    ''' These are structure fields, so the Apt_ calls made on them change the stored values in place
    ''' rather than a copy.
    ''' </summary>
    Private m_merkerAssi2 As New merkerAssi2
    Private m_merkerAssi3 As New merkerAssi3
    Public m_merkerAssi4 As New merkerAssi4

    Public m_DS_Referenzlisten As DataSet

    Sub New(ByRef u_DS_Referenzlisten As DataSet)

        m_DS_Referenzlisten = u_DS_Referenzlisten

    End Sub

    ''' <summary>
    ''' These accessors work on the step-2 snapshot, which holds the last values read from that form
    ''' or set here.
    ''' </summary>
    Public Function GetMerkerSplan() As String
        Return m_merkerAssi2.tbxSplanText

    End Function
    Public Sub SetMerkerSplan(ByVal s As String)
        m_merkerAssi2.tbxSplanText = s

    End Sub
    Public Function GetMerkerSuperbase() As String
        Return m_merkerAssi2.tbxSuperbaseText

    End Function
    Public Sub SetMerkerSuperbase(ByVal s As String)
        m_merkerAssi2.tbxSuperbaseText = s

    End Sub
    Public Function GetMerkerMasterschool() As String
        Return m_merkerAssi2.tbxMasterschool

    End Function
    Public Sub SetMerkerMasterschool(ByVal s As String)
        m_merkerAssi2.tbxMasterschool = s

    End Sub
    Public Function GetMerkerReorg() As Boolean
        Return m_merkerAssi2.blReorg

    End Function
    Public Sub GetAClick(ByVal sender As Object, ByVal e As System.EventArgs)


        ' Clicks are ignored once the index reaches m_letzerASSi (5), so the last step's navigator
        ' changes nothing here.
        If m_int_Aktueller_Assi < m_letzerASSi And m_int_Aktueller_Assi >= 1 And Not m_int_Aktueller_Assi = 0 Then
            ' Runs before the index changes, because getAssisInformation picks the form type from
            ' the current index.
            Call getAssisInformation()


            ' Name is resolved at run time on the sender. Any other name leaves the index and
            ' result unchanged.
            Select Case sender.Name

                Case "btnback"
                    m_int_Aktueller_Assi = m_int_Aktueller_Assi - 1

                    Me.m_DialogResult = "back"

                Case "btnCancel"

                    Me.m_DialogResult = "cancel"
                    Me.m_Stop = True


                Case "btngo"

                    Me.m_DialogResult = "weiter"
                    ' Example: going forward at step 4 sets m_Stop and moves the index to 5.
                    If m_int_Aktueller_Assi = 4 Then
                        Me.m_Stop = True
                    End If
                    m_int_Aktueller_Assi = m_int_Aktueller_Assi + 1

            End Select

        End If


    End Sub
    ''' <summary>
    ''' Step 3 shows Assi4, and steps 4 and 5 both show Assi3. ShowDialog blocks until the form
    ''' closes, and navigator clicks during it run GetAClick.
    ''' </summary>
    Public Sub showVersion()

        If Me.m_int_Aktueller_Assi = 1 Then
            Dim asi = New Assi1()


            AddHandler asi.AssistentNavigator1.EveGetAClick, AddressOf Me.GetAClick

            m_obj_Aktueller_Assi = asi
            asi.ShowDialog()
            asi.Dispose()
        ElseIf Me.m_int_Aktueller_Assi = 2 Then
            Dim asi = New Assi2()
            Call m_merkerAssi2.Apt_SetProp(asi)
            AddHandler asi.AssistentNavigator1.EveGetAClick, AddressOf Me.GetAClick
            m_obj_Aktueller_Assi = asi
            asi.ShowDialog()
            asi.Dispose()

        ElseIf Me.m_int_Aktueller_Assi = 3 Then
            Dim asi = New Assi4()
            Call m_merkerAssi4.Apt_SetProp(asi)

            AddHandler asi.AssistentNavigator1.EveGetAClick, AddressOf Me.GetAClick
            m_obj_Aktueller_Assi = asi
            asi.ShowDialog()
            asi.Dispose()
        ElseIf Me.m_int_Aktueller_Assi = 4 Then
            Dim asi = New Assi3()


            AddHandler asi.AssistentNavigator.EveGetAClick, AddressOf Me.GetAClick
            m_obj_Aktueller_Assi = asi
            asi.ShowDialog()
            asi.Dispose()
        ElseIf Me.m_int_Aktueller_Assi = m_letzerASSi Then
            Dim asi = New Assi3()


            AddHandler asi.AssistentNavigator.EveGetAClick, AddressOf Me.GetAClick
            m_obj_Aktueller_Assi = asi
            asi.ShowDialog()
            asi.Dispose()

        End If

    End Sub

    Private Sub getAssisInformation()

        If Not m_obj_Aktueller_Assi Is Nothing Then
            If Me.m_int_Aktueller_Assi = 1 Then

            ElseIf Me.m_int_Aktueller_Assi = 2 Then
                Call m_merkerAssi2.Apt_GetProp(CType(m_obj_Aktueller_Assi, Assi2))
            ElseIf Me.m_int_Aktueller_Assi = 3 Then
                Call m_merkerAssi4.Apt_GetProp(CType(m_obj_Aktueller_Assi, Assi4))
            End If
        End If

    End Sub


End Class
