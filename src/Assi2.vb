' Collects three setup locations from the user and keeps the navigator's "Weiter" button enabled
' only while all three check out: an S-Plan data folder, the SB30.exe program file and an SVP-BW
' folder. On load, saved paths are read from the current user's Software\SVPImporte registry key
' into the text boxes. Apt_is_Ready then re-checks every location. It writes the valid S-Plan and
' SB30 paths back to that key and stores the results in three flags. The navigator's click event
' closes the form.
Imports Microsoft.Win32
Imports System.IO
Public Class Assi2


    ''' <summary>
    ''' Validity flags filled in by Apt_is_Ready; the go button is enabled only when all three are
    ''' True.
    ''' </summary>
    Private m_SplanOrdner_Exists As Boolean = False
    Private m_Superbase_Exists As Boolean = False
    Private m_Estrella_Exists As Boolean = False

    Private Sub AssistentNavigator1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AssistentNavigator1.Load
        AddHandler AssistentNavigator1.EveGetAClick, AddressOf getClickSub
    End Sub
    ''' <summary>
    ''' Assigning the text boxes fires their TextChanged handlers, so Apt_is_Ready already runs
    ''' during loading before the explicit call at the end.
    ''' </summary>
    Private Sub Assi2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AssistentNavigator1.btngo.Enabled = False
        AssistentNavigator1.btngo.Text = "Weiter >"
        Try
            Dim mreg3 As RegistryKey
            ' If the key is missing, OpenSubKey returns Nothing. The next GetValue call then
            ' throws, and the catch block shows the registry error message.
            mreg3 = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\SVPImporte", True)

            tbxsb30.Text = CStr(mreg3.GetValue("pathSB30"))
            tbxSplan.Text = CStr(mreg3.GetValue("pathSPLAN"))
            mreg3.Close()
        Catch ex As Exception
            MessageBox.Show("Fehler beim lesen der Registry.")
        End Try
        Apt_is_Ready()
    End Sub
    Private Sub getClickSub(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub
    ''' <summary>
    ''' Each check first resets its flag and button colour, so a location that was valid earlier
    ''' becomes invalid again if its path no longer passes. The registry key is opened writable
    ''' because valid paths are saved right away.
    ''' </summary>
    Public Sub Apt_is_Ready()

        Dim mreg As RegistryKey
        mreg = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\SVPImporte", True)
        ' When the fixed default folder exists, it is used as the SVP-BW path and the controls for
        ' choosing it are hidden.
        If System.IO.Directory.Exists("C:\Programme\svpbw10\basic\s-plan") = True Then
            btnMasterschool.BackColor = Color.Green
            tbxMasterschool.Text = "C:\Programme\svpbw10\basic\s-plan"
            btnMasterschool.Visible = False
            tbxMasterschool.Visible = False
            Label7.Visible = False
        Else
            btnMasterschool.BackColor = SystemColors.Control
        End If


        m_SplanOrdner_Exists = False
        btnBF.BackColor = SystemColors.Control
        Try
            If System.IO.Directory.Exists(tbxSplan.Text) = True Then
                ' The S-Plan folder counts as valid only if it has a subfolder d holding
                ' KLASSEN.SBF. Only then is the path written to the registry.
                If System.IO.Directory.Exists(tbxSplan.Text & "\d") = True Then
                    If System.IO.File.Exists(tbxSplan.Text & "\d\KLASSEN.SBF") = True Then
                        m_SplanOrdner_Exists = True
                        btnBF.BackColor = Color.Green
                        mreg.SetValue("pathSPLAN", tbxSplan.Text)
                    Else
                        m_SplanOrdner_Exists = False
                        btnBF.BackColor = SystemColors.Control
                    End If
                End If
            End If
        Catch ex As Exception
        End Try

        m_Estrella_Exists = False
        Try
            ' A missing SVP-BW folder is created from a non-empty path, which then counts as
            ' valid. An empty path stays invalid and shows no message.
            If System.IO.Directory.Exists(tbxMasterschool.Text) = True Then
                m_Estrella_Exists = True
                btnMasterschool.BackColor = Color.Green
            Else
                Try
                    If Not tbxMasterschool.Text = "" Then
                        System.IO.Directory.CreateDirectory(tbxMasterschool.Text)
                        m_Estrella_Exists = True
                        btnMasterschool.BackColor = Color.Green
                    End If
                Catch ex As Exception
                    MessageBox.Show("Verzeichnis SVP-BW wurde nicht gefunden." & vbCrLf & "Geben Sie einen gültigen Pfad an.")

                End Try
            End If
        Catch ex As Exception

        End Try


        m_Superbase_Exists = False
        btnSb30.BackColor = SystemColors.Control
        Try
            ' The file must exist and its name must contain SB30.EXE; only then is the path stored
            ' under pathSB30.
            If System.IO.File.Exists(tbxsb30.Text) = True Then
                ' The name is compared in upper case, so "C:\sb\sb30.exe" passes as "C:\sb\SB30.EXE" does.
                If tbxsb30.Text.ToUpper.Contains("SB30.EXE") Then
                    m_Superbase_Exists = True
                    btnSb30.BackColor = Color.Green
                    mreg.SetValue("pathSB30", tbxsb30.Text)
                Else
                    m_Superbase_Exists = False
                    btnSb30.BackColor = SystemColors.Control
                End If
            End If
        Catch ex As Exception

        End Try
        If m_SplanOrdner_Exists = True And m_Superbase_Exists = True And m_Estrella_Exists = True Then
            AssistentNavigator1.btngo.Enabled = True
        Else
            AssistentNavigator1.btngo.Enabled = False
        End If
        If AssistentNavigator1.btngo.Enabled = True Then
            Try


            Catch ex As Exception

            End Try

        Else
        End If
    End Sub


    Private Sub btnBF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBF.Click
        FolderBrowserDialog1.ShowNewFolderButton = False
        If FolderBrowserDialog1.ShowDialog() = DialogResult.OK Then tbxSplan.Text = FolderBrowserDialog1.SelectedPath
    End Sub
    Private Sub btnSb30_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSb30.Click
        OpenFileDialog1.CheckPathExists = True
        OpenFileDialog1.Title = "Geben Sie den Pfad zur SB30.exe an."
        OpenFileDialog1.Filter = "Superbase|*.exe|Alle Dateien|*.*"
        OpenFileDialog1.FileName = "Sb30.exe"
        ' Apt_is_Ready runs here even if the dialog was cancelled. If the text did change, it also
        ' already ran through tbxsb30_TextChanged.
        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then tbxsb30.Text = OpenFileDialog1.FileName

        Apt_is_Ready()
    End Sub
    Private Sub tbxSplan_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbxSplan.TextChanged
        Apt_is_Ready()
    End Sub
    Private Sub tbxsb30_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbxsb30.TextChanged
        Apt_is_Ready()
    End Sub


    ''' <summary>
    ''' Unlike the other two fields, tbxMasterschool has no TextChanged handler here. The folder
    ''' chosen here is checked on the next call to Apt_is_Ready.
    ''' </summary>
    Private Sub btnMasterschool_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMasterschool.Click
        FolderBrowserDialog1.ShowNewFolderButton = False
        If FolderBrowserDialog1.ShowDialog() = DialogResult.OK Then tbxMasterschool.Text = FolderBrowserDialog1.SelectedPath
    End Sub
End Class
