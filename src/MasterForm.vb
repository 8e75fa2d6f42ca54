Option Explicit On
Imports System.io
Imports System.Data


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class MasterForm
    Inherits System.Windows.Forms.Form

#Region "Member"
    ''' <summary>
    ''' Holds the main export window: the fields for its working state, the construction and
    ''' disposal of its controls, and their layout. New runs InitializeComponent, which builds the
    ''' controls and places them. A panel docked on the left holds the start, cancel, protocol and
    ''' close buttons, a list box and a progress bar. A two-page tab control holds the import
    ''' buttons and list boxes, and an information list sits below it. Dispose then releases the
    ''' component container before the base form.
    ''' </summary>
    Private m_ErrMessage As Boolean
    Private m_Steuerung As SteuerungAssistent

    Private m_proc_Reorg As Process
    Private m_GrafikIndex As Integer
    Private m_GrafikLanSer As Boolean
    Private m_GrafikDyn As System.TimeSpan
    ''' <summary>
    ''' These three DataSets and the mapper are created with the form, so code can add tables to
    ''' them without first checking for Nothing.
    ''' </summary>
    Private m_DS_Referenzlisten As New DataSet
    Private m_dsLehrer As New DataSet
    Private m_dsKlasse As New DataSet
    Private m_WL_Mapper As New WL_Mapper_UniversalCLS

    ' Datentabellen, die die eingelesenen Datensätze aufnehmen
    Private m_tabellen As New List(Of DataTable)
    'Merker für die Erledigungsmeldung
    Private m_tp0 As TabPage

    ''' <summary>
    ''' Nothing in this file assigns the four icons, so they stay Nothing until code sets them.
    ''' </summary>
    Private m_IconRed As System.Drawing.Icon
    Private m_IconGreen As System.Drawing.Icon
    Private m_IconYel As System.Drawing.Icon
    Private m_IconNoAct As System.Drawing.Icon
    'Merker: die Prüfung hat die S-Plan-Tabellen eingelesen
    Private importOK As Boolean




#End Region

    ''' <summary>
    ''' InitializeComponent must run before any control is touched; the field initializers above
    ''' have already run when it starts.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The container is released only when disposing is True; on the finalizer path, managed
        ' components must not be touched.
        If disposing AndAlso components IsNot Nothing Then
            ' The timer is the only control created with Me.components as its container, so this
            ' call disposes it; the other controls are disposed by the base form through its
            ' Controls collection.
            components.Dispose()
        End If
        ' The base form is disposed last, after the components it hosts.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MasterForm))
        Me.ToolStripContainer1 = New System.Windows.Forms.ToolStripContainer
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.lbxFehlerSplanStrukt = New System.Windows.Forms.ListBox
        Me.btnSPlanCheck = New System.Windows.Forms.Button
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.lbxLehrer = New System.Windows.Forms.ListBox
        Me.btnArchiv = New System.Windows.Forms.Button
        Me.btnIMPInventar = New System.Windows.Forms.Button
        Me.btnZeugnisdaten = New System.Windows.Forms.Button
        Me.btnGENVertretung = New System.Windows.Forms.Button
        Me.btnIMPFächer = New System.Windows.Forms.Button
        Me.btnImpKursDatenSCH = New System.Windows.Forms.Button
        Me.btnIMPSchueler = New System.Windows.Forms.Button
        Me.btnPESStatistik = New System.Windows.Forms.Button
        Me.btnIMPKlassen = New System.Windows.Forms.Button
        Me.btnImpAusbildungsbetr = New System.Windows.Forms.Button
        Me.btnIMPLehrer = New System.Windows.Forms.Button
        Me.btnimpraum = New System.Windows.Forms.Button
        Me.lbxInfo = New System.Windows.Forms.ListBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.ButtonClosePRG = New System.Windows.Forms.Button
        Me.ButtonProtokolle = New System.Windows.Forms.Button
        Me.ToolStripProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.ListBox1 = New System.Windows.Forms.ListBox
        Me.btnAbbrechen = New System.Windows.Forms.Button
        Me.StartScan = New System.Windows.Forms.Button
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
        Me.timSBFREADER = New System.Windows.Forms.Timer(Me.components)
        Me.ToolStripContainer1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStripContainer1
        '
        '
        'ToolStripContainer1.ContentPanel
        '
        Me.ToolStripContainer1.ContentPanel.Size = New System.Drawing.Size(150, 150)
        Me.ToolStripContainer1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStripContainer1.Name = "ToolStripContainer1"
        Me.ToolStripContainer1.Size = New System.Drawing.Size(150, 175)
        Me.ToolStripContainer1.TabIndex = 0
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Location = New System.Drawing.Point(147, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(541, 332)
        Me.TabControl1.TabIndex = 17
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.lbxFehlerSplanStrukt)
        Me.TabPage2.Controls.Add(Me.btnSPlanCheck)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(533, 306)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Export-Informationen"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'lbxFehlerSplanStrukt
        '
        Me.lbxFehlerSplanStrukt.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.lbxFehlerSplanStrukt.FormattingEnabled = True
        Me.lbxFehlerSplanStrukt.Location = New System.Drawing.Point(6, 8)
        Me.lbxFehlerSplanStrukt.Name = "lbxFehlerSplanStrukt"
        Me.lbxFehlerSplanStrukt.Size = New System.Drawing.Size(521, 290)
        Me.lbxFehlerSplanStrukt.TabIndex = 0
        '
        'btnSPlanCheck
        '
        Me.btnSPlanCheck.Location = New System.Drawing.Point(262, 154)
        Me.btnSPlanCheck.Name = "btnSPlanCheck"
        Me.btnSPlanCheck.Size = New System.Drawing.Size(117, 49)
        Me.btnSPlanCheck.TabIndex = 21
        Me.btnSPlanCheck.Text = "btnSPlanCheck"
        Me.btnSPlanCheck.UseVisualStyleBackColor = True
        Me.btnSPlanCheck.Visible = False
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.lbxLehrer)
        Me.TabPage1.Controls.Add(Me.btnArchiv)
        Me.TabPage1.Controls.Add(Me.btnIMPInventar)
        Me.TabPage1.Controls.Add(Me.btnZeugnisdaten)
        Me.TabPage1.Controls.Add(Me.btnGENVertretung)
        Me.TabPage1.Controls.Add(Me.btnIMPFächer)
        Me.TabPage1.Controls.Add(Me.btnImpKursDatenSCH)
        Me.TabPage1.Controls.Add(Me.btnIMPSchueler)
        Me.TabPage1.Controls.Add(Me.btnPESStatistik)
        Me.TabPage1.Controls.Add(Me.btnIMPKlassen)
        Me.TabPage1.Controls.Add(Me.btnImpAusbildungsbetr)
        Me.TabPage1.Controls.Add(Me.btnIMPLehrer)
        Me.TabPage1.Controls.Add(Me.btnimpraum)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(533, 306)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "TabPage1"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'lbxLehrer
        '
        Me.lbxLehrer.FormattingEnabled = True
        Me.lbxLehrer.Location = New System.Drawing.Point(339, 33)
        Me.lbxLehrer.Name = "lbxLehrer"
        Me.lbxLehrer.Size = New System.Drawing.Size(108, 212)
        Me.lbxLehrer.TabIndex = 20
        '
        'btnArchiv
        '
        Me.btnArchiv.Location = New System.Drawing.Point(151, 117)
        Me.btnArchiv.Name = "btnArchiv"
        Me.btnArchiv.Size = New System.Drawing.Size(126, 29)
        Me.btnArchiv.TabIndex = 19
        Me.btnArchiv.Text = "Archiv"
        Me.btnArchiv.UseVisualStyleBackColor = True
        '
        'btnIMPInventar
        '
        Me.btnIMPInventar.Location = New System.Drawing.Point(151, 82)
        Me.btnIMPInventar.Name = "btnIMPInventar"
        Me.btnIMPInventar.Size = New System.Drawing.Size(126, 29)
        Me.btnIMPInventar.TabIndex = 18
        Me.btnIMPInventar.Text = "btnIMPInventar"
        Me.btnIMPInventar.UseVisualStyleBackColor = True
        '
        'btnZeugnisdaten
        '
        Me.btnZeugnisdaten.Location = New System.Drawing.Point(153, 221)
        Me.btnZeugnisdaten.Name = "btnZeugnisdaten"
        Me.btnZeugnisdaten.Size = New System.Drawing.Size(132, 44)
        Me.btnZeugnisdaten.TabIndex = 17
        Me.btnZeugnisdaten.Text = "btnZeugnisdaten"
        Me.btnZeugnisdaten.UseVisualStyleBackColor = True
        '
        'btnGENVertretung
        '
        Me.btnGENVertretung.Location = New System.Drawing.Point(152, 170)
        Me.btnGENVertretung.Name = "btnGENVertretung"
        Me.btnGENVertretung.Size = New System.Drawing.Size(127, 43)
        Me.btnGENVertretung.TabIndex = 15
        Me.btnGENVertretung.Text = "btnGENVertretung"
        Me.btnGENVertretung.UseVisualStyleBackColor = True
        '
        'btnIMPFächer
        '
        Me.btnIMPFächer.Location = New System.Drawing.Point(7, 219)
        Me.btnIMPFächer.Name = "btnIMPFächer"
        Me.btnIMPFächer.Size = New System.Drawing.Size(140, 46)
        Me.btnIMPFächer.TabIndex = 12
        Me.btnIMPFächer.Text = "btnIMPFächer"
        Me.btnIMPFächer.UseVisualStyleBackColor = True
        '
        'btnImpKursDatenSCH
        '
        Me.btnImpKursDatenSCH.Location = New System.Drawing.Point(153, 6)
        Me.btnImpKursDatenSCH.Name = "btnImpKursDatenSCH"
        Me.btnImpKursDatenSCH.Size = New System.Drawing.Size(124, 34)
        Me.btnImpKursDatenSCH.TabIndex = 16
        Me.btnImpKursDatenSCH.Text = "btnImpKursDatenSCH"
        Me.btnImpKursDatenSCH.UseVisualStyleBackColor = True
        '
        'btnIMPSchueler
        '
        Me.btnIMPSchueler.Location = New System.Drawing.Point(7, 176)
        Me.btnIMPSchueler.Name = "btnIMPSchueler"
        Me.btnIMPSchueler.Size = New System.Drawing.Size(140, 37)
        Me.btnIMPSchueler.TabIndex = 11
        Me.btnIMPSchueler.Text = "btnSchueler"
        Me.btnIMPSchueler.UseVisualStyleBackColor = True
        '
        'btnPESStatistik
        '
        Me.btnPESStatistik.Location = New System.Drawing.Point(151, 46)
        Me.btnPESStatistik.Name = "btnPESStatistik"
        Me.btnPESStatistik.Size = New System.Drawing.Size(126, 30)
        Me.btnPESStatistik.TabIndex = 13
        Me.btnPESStatistik.Text = "btnPESStatistik"
        Me.btnPESStatistik.UseVisualStyleBackColor = True
        '
        'btnIMPKlassen
        '
        Me.btnIMPKlassen.Location = New System.Drawing.Point(7, 129)
        Me.btnIMPKlassen.Name = "btnIMPKlassen"
        Me.btnIMPKlassen.Size = New System.Drawing.Size(140, 41)
        Me.btnIMPKlassen.TabIndex = 10
        Me.btnIMPKlassen.Text = "btnIMPKlassen"
        Me.btnIMPKlassen.UseVisualStyleBackColor = True
        '
        'btnImpAusbildungsbetr
        '
        Me.btnImpAusbildungsbetr.Location = New System.Drawing.Point(6, 82)
        Me.btnImpAusbildungsbetr.Name = "btnImpAusbildungsbetr"
        Me.btnImpAusbildungsbetr.Size = New System.Drawing.Size(141, 41)
        Me.btnImpAusbildungsbetr.TabIndex = 9
        Me.btnImpAusbildungsbetr.Text = "btnImpAusbildungsbetr"
        Me.btnImpAusbildungsbetr.UseVisualStyleBackColor = True
        '
        'btnIMPLehrer
        '
        Me.btnIMPLehrer.Location = New System.Drawing.Point(6, 6)
        Me.btnIMPLehrer.Name = "btnIMPLehrer"
        Me.btnIMPLehrer.Size = New System.Drawing.Size(141, 34)
        Me.btnIMPLehrer.TabIndex = 4
        Me.btnIMPLehrer.Text = "btnIMPLehrer"
        Me.btnIMPLehrer.UseVisualStyleBackColor = True
        '
        'btnimpraum
        '
        Me.btnimpraum.Location = New System.Drawing.Point(7, 46)
        Me.btnimpraum.Name = "btnimpraum"
        Me.btnimpraum.Size = New System.Drawing.Size(140, 30)
        Me.btnimpraum.TabIndex = 8
        Me.btnimpraum.Text = "btnRaum"
        Me.btnimpraum.UseVisualStyleBackColor = True
        '
        'lbxInfo
        '
        Me.lbxInfo.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbxInfo.FormattingEnabled = True
        Me.lbxInfo.Location = New System.Drawing.Point(156, 338)
        Me.lbxInfo.Name = "lbxInfo"
        Me.lbxInfo.Size = New System.Drawing.Size(532, 121)
        Me.lbxInfo.TabIndex = 6
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.ControlDark
        Me.Panel1.Controls.Add(Me.ButtonClosePRG)
        Me.Panel1.Controls.Add(Me.ButtonProtokolle)
        Me.Panel1.Controls.Add(Me.ToolStripProgressBar1)
        Me.Panel1.Controls.Add(Me.ListBox1)
        Me.Panel1.Controls.Add(Me.btnAbbrechen)
        Me.Panel1.Controls.Add(Me.StartScan)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(147, 464)
        Me.Panel1.TabIndex = 0
        '
        'ButtonClosePRG
        '
        Me.ButtonClosePRG.Location = New System.Drawing.Point(3, 83)
        Me.ButtonClosePRG.Name = "ButtonClosePRG"
        Me.ButtonClosePRG.Size = New System.Drawing.Size(141, 34)
        Me.ButtonClosePRG.TabIndex = 25
        Me.ButtonClosePRG.Text = "Programm beenden"
        Me.ButtonClosePRG.UseVisualStyleBackColor = True
        '
        'ButtonProtokolle
        '
        Me.ButtonProtokolle.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.ButtonProtokolle.Location = New System.Drawing.Point(82, 41)
        Me.ButtonProtokolle.Name = "ButtonProtokolle"
        Me.ButtonProtokolle.Size = New System.Drawing.Size(62, 35)
        Me.ButtonProtokolle.TabIndex = 23
        Me.ButtonProtokolle.Text = "Protokolle"
        Me.ButtonProtokolle.UseVisualStyleBackColor = True
        '
        'ToolStripProgressBar1
        '
        Me.ToolStripProgressBar1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ToolStripProgressBar1.Location = New System.Drawing.Point(3, 439)
        Me.ToolStripProgressBar1.Name = "ToolStripProgressBar1"
        Me.ToolStripProgressBar1.Size = New System.Drawing.Size(138, 22)
        Me.ToolStripProgressBar1.TabIndex = 22
        '
        'ListBox1
        '
        Me.ListBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ListBox1.FormattingEnabled = True
        Me.ListBox1.Location = New System.Drawing.Point(2, 119)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(138, 316)
        Me.ListBox1.TabIndex = 5
        '
        'btnAbbrechen
        '
        Me.btnAbbrechen.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.btnAbbrechen.Enabled = False
        Me.btnAbbrechen.Location = New System.Drawing.Point(3, 41)
        Me.btnAbbrechen.Name = "btnAbbrechen"
        Me.btnAbbrechen.Size = New System.Drawing.Size(73, 35)
        Me.btnAbbrechen.TabIndex = 7
        Me.btnAbbrechen.Text = "Abbrechen"
        Me.btnAbbrechen.UseVisualStyleBackColor = True
        '
        'StartScan
        '
        Me.StartScan.Location = New System.Drawing.Point(3, 3)
        Me.StartScan.Name = "StartScan"
        Me.StartScan.Size = New System.Drawing.Size(141, 34)
        Me.StartScan.TabIndex = 3
        Me.StartScan.Text = "Export starten"
        Me.StartScan.UseVisualStyleBackColor = True
        '
        'timSBFREADER
        '
        Me.timSBFREADER.Interval = 200
        '
        'MasterForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(690, 464)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.lbxInfo)
        Me.Controls.Add(Me.Panel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(698, 491)
        Me.MinimizeBox = False
        Me.Name = "MasterForm"
        Me.Text = "SVP-BW 1.0 S-Plan-Export"
        Me.ToolStripContainer1.ResumeLayout(False)
        Me.ToolStripContainer1.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    ''' <summary>
    ''' WithEvents fields attach their Handles-clause handlers when assigned in InitializeComponent;
    ''' assigning a new control here moves those handlers to it.
    ''' </summary>
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents StartScan As System.Windows.Forms.Button
    Friend WithEvents ToolStripContainer1 As System.Windows.Forms.ToolStripContainer
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    ''' <summary>
    ''' Its Interval is 200 ms, but it does not tick until Enabled is set to True.
    ''' </summary>
    Friend WithEvents timSBFREADER As System.Windows.Forms.Timer
    Friend WithEvents btnIMPLehrer As System.Windows.Forms.Button
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    ''' <summary>
    ''' It is anchored on all four sides, so it stretches with the form, but the form's MaximumSize
    ''' and hidden maximize box keep that growth small.
    ''' </summary>
    Friend WithEvents lbxInfo As System.Windows.Forms.ListBox
    ''' <summary>
    ''' It starts disabled, so cancelling is impossible until code enables it.
    ''' </summary>
    Friend WithEvents btnAbbrechen As System.Windows.Forms.Button
    Friend WithEvents btnimpraum As System.Windows.Forms.Button
    Friend WithEvents btnImpAusbildungsbetr As System.Windows.Forms.Button
    Friend WithEvents btnIMPKlassen As System.Windows.Forms.Button
    Friend WithEvents btnIMPSchueler As System.Windows.Forms.Button
    Friend WithEvents btnIMPFächer As System.Windows.Forms.Button
    Friend WithEvents btnPESStatistik As System.Windows.Forms.Button
    Friend WithEvents btnGENVertretung As System.Windows.Forms.Button
    Friend WithEvents btnImpKursDatenSCH As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    ''' <summary>
    ''' With DrawMode set to OwnerDrawFixed, the list box paints no items by itself; a DrawItem
    ''' handler must draw each one.
    ''' </summary>
    Friend WithEvents lbxFehlerSplanStrukt As System.Windows.Forms.ListBox
    Friend WithEvents btnZeugnisdaten As System.Windows.Forms.Button
    Friend WithEvents btnIMPInventar As System.Windows.Forms.Button
    Friend WithEvents btnArchiv As System.Windows.Forms.Button
    ''' <summary>
    ''' It starts hidden and sits on top of the error list, so it appears only after code sets
    ''' Visible to True.
    ''' </summary>
    Friend WithEvents btnSPlanCheck As System.Windows.Forms.Button
    Friend WithEvents lbxLehrer As System.Windows.Forms.ListBox
    ''' <summary>
    ''' Despite its name it is a plain ProgressBar, anchored bottom-left so it follows the bottom
    ''' edge of Panel1.
    ''' </summary>
    Friend WithEvents ToolStripProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents ButtonProtokolle As System.Windows.Forms.Button
    Friend WithEvents ButtonClosePRG As System.Windows.Forms.Button

End Class
