' Part of MasterForm that appends timestamped lines to two text logs in the application's startup
' folder, shows error-list entries with status icons, summarises missing-data entries, and runs
' the full timetable generation. FehlerProtokoll also shows each error in a message box, and
' InfoProtokoll sends its own write failures to FehlerProtokoll. startchksplanResume reads the
' items of lbxFehlerSplanStrukt, which lbxSPLANFehler_DrawItem also paints, and copies matching
' ones into lbxInfo. btnGenXML_Click empties the XML\Vertretung folder first, then calls three
' generation handlers in a fixed order between two info log lines.
Option Explicit On 

Imports System.IO
Imports System.Reflection
Imports System.Drawing.Printing
Imports System.Drawing


Partial Public Class MasterForm
    Inherits System.Windows.Forms.Form

#Region "//--Variablen--//"

#End Region

#Region "//--Public Subs--//"
    ''' <summary>
    ''' File.AppendText creates the file if it is missing and otherwise appends, so entries build up
    ''' across runs; Now is turned into text using the current culture.
    ''' </summary>
    Public Sub FehlerProtokoll(ByVal s As String)
        Dim anzahlModule As [Module]
        Dim tempCount As Integer
        Dim Datei As String
        anzahlModule = System.Reflection.Assembly.GetExecutingAssembly().GetModules()(0)
        Dim SW As StreamWriter = Nothing
        Try
            tempCount = anzahlModule.Name.Length
            Datei = Application.StartupPath & "\ProtokollFehler.txt"
            SW = File.AppendText(Datei)
            s = Now & ": " & s
            SW.WriteLine(s)
            SW.Close()
            MessageBox.Show("Fehlerprotokoll:  " & s)
        Catch
            ' SW is still Nothing when AppendText itself failed, so it is only closed if it was
            ' opened; the error is not rethrown.
            If Not SW Is Nothing Then SW.Close()
            MessageBox.Show("Fehler beim FehlerProtokoll schreiben !!!")
        End Try
    End Sub

    ''' <summary>
    ''' Works like FehlerProtokoll but writes to a separate file and shows no message box unless
    ''' writing fails.
    ''' </summary>
    Public Sub InfoProtokoll(ByVal s As String)
        Dim anzahlModule As [Module]
        Dim tempCount As Integer
        Dim Datei As String
        anzahlModule = System.Reflection.Assembly.GetExecutingAssembly().GetModules()(0)
        Dim SW As StreamWriter = Nothing
        Try
            tempCount = anzahlModule.Name.Length
            Datei = Application.StartupPath & "\ProtokollInfo.txt"
            SW = File.AppendText(Datei)
            s = Now & ": " & s
            SW.WriteLine(s)
            SW.Close()


        Catch
            If Not SW Is Nothing Then SW.Close()
            ' The failure is logged through FehlerProtokoll, which also shows it to the user.
            FehlerProtokoll("class Basis sub InfoProtokoll 1:" & "Fehler beim InfoProtokoll schreiben")
        End Try
    End Sub


#End Region

#Region "//--Private Subs--//"


    Private Sub ManagerSPlanCheck()

        Me.lbxFehlerSplanStrukt.Visible = True

    End Sub


    ''' <summary>
    ''' Each row gets an icon at x = 0 and its text shifted 12 px right to leave room for the icon;
    ''' any failure while drawing is ignored.
    ''' </summary>
    Private Sub lbxSPLANFehler_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles lbxFehlerSplanStrukt.DrawItem
        Try
            Dim ic As Icon
            Dim fc As Brush

            If Me.lbxFehlerSplanStrukt.Items.Count > 0 Then

                ' NoMatches is -1, the index passed when there is no item to paint.
                If e.Index <> ListBox.NoMatches Then
                    e.DrawBackground()


                    ic = Me.m_IconGreen
                    fc = Brushes.Black

                    Try
                        ' Items are Object, so m_FehlerGrad is resolved at run time; values other
                        ' than 1 to 3, or an item without that member, keep the green default.
                        Select Case CInt(Me.lbxFehlerSplanStrukt.Items(e.Index).m_FehlerGrad)
                            Case 1
                                ic = m_IconNoAct
                                fc = Brushes.Black
                            Case 2
                                ic = m_IconRed
                                fc = Brushes.Black
                            Case 3
                                ic = m_IconYel
                                fc = Brushes.Black
                        End Select
                    Catch ex As Exception

                    End Try

                    e.Graphics.DrawString(Me.lbxFehlerSplanStrukt.Items(e.Index).ToString(), e.Font, fc, New RectangleF(e.Bounds.X + 12, e.Bounds.Y - 2, e.Bounds.Width, e.Bounds.Height))
                    e.Graphics.DrawIcon(ic, 0, e.Bounds.Y)
                    e.DrawFocusRectangle()
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub startchksplanResume()
        Dim AktAnzahlFehler As Integer
        Dim AltAnzahlFehler As Integer
        Dim LText As String = ""
        ' Every item must be a FehlerSplanStrukt, or the implicit cast in the loop throws.
        For Each Fehler As FehlerSplanStrukt In Me.lbxFehlerSplanStrukt.Items

            ' The last 10 characters of the name are dropped before comparing, so "BLKENN"
            ' followed by 10 characters matches; a name shorter than 10 characters makes
            ' Strings.Left throw, which ends the loop.
            If Strings.Left(Fehler.m_Fehlername, Fehler.m_Fehlername.Length - 10) = "BLKENN" Then
                AktAnzahlFehler += 1
                LText = "- BLKENNdaten sind nicht vorhanden. Sie können keine Stundenpläne erstellen." & vbCrLf
            End If


            If Strings.Left(Fehler.m_Fehlername, Fehler.m_Fehlername.Length - 10) = "SPLANDAT" Then
                AktAnzahlFehler += 1
                LText = LText & "- SPLANDATdaten sind nicht vorhanden. Sie können keinen Stundenplan importieren." & vbCrLf
            End If

            If Strings.Left(Fehler.m_Fehlername, Fehler.m_Fehlername.Length - 10) = "LABVER" Then
                AktAnzahlFehler += 1
                LText = LText & "- LABVERdaten sind nicht vorhanden. Sie können keinen Vertretungsplan importieren." & vbCrLf
            End If

            If Strings.Left(Fehler.m_Fehlername, Fehler.m_Fehlername.Length - 10) = "SCHULDAT" Then
                AktAnzahlFehler += 1
                LText = LText & "- SCHULDATdaten sind nicht vorhanden. " & vbCrLf
            End If

            If Strings.Left(Fehler.m_Fehlername, Fehler.m_Fehlername.Length - 10) = "KALENDER" Then
                AktAnzahlFehler += 1
                LText = LText & "- KALENDERdaten sind nicht vorhanden." & vbCrLf
            End If

            ' The count only changes when this item matched one of the five prefixes, so only
            ' matched entries are copied to lbxInfo with their description.
            If AltAnzahlFehler <> AktAnzahlFehler Then
                Me.lbxInfo.Items.Add(Fehler.m_Fehlername & " " & Fehler.m_Fehlerbeschreibung)
            End If
            AltAnzahlFehler = AktAnzahlFehler
        Next
    End Sub

#End Region

#Region "//--Events--//"


    Private Sub btnGenXML_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            ' The folder is deleted recursively and then created again, so generation starts with
            ' an empty folder.
            If System.IO.Directory.Exists(GetRoot() & "XML\Vertretung") = True Then
                System.IO.Directory.Delete(GetRoot() & "XML\Vertretung", True)
            End If
            System.IO.Directory.CreateDirectory(GetRoot() & "XML\Vertretung")

            InfoProtokoll("***************************+Aktion alle Stundenpläne generieren wurde gestartet**************************")
            ' Class plans run first, then teacher plans, then substitutions. An exception stops
            ' the remaining steps and skips the closing info line.
            btnGENSTPKlassen_Click(sender, e)
            btnGENLehrerSTP_Click(sender, e)
            btnGENVertretung_Click(sender, e)
            InfoProtokoll("***************************+Aktion alle Stundenpläne generieren wurde abgeschlossen**************************")
        Catch ex As Exception
            FehlerProtokoll("class Basis sub btnGENXML 1:" & vbCrLf & ex.Message)
        End Try
    End Sub

#End Region


End Class
