<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Assi4
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Assi4))
    Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
    Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
    Me.Label3 = New System.Windows.Forms.Label
    Me.AssistentNavigator1 = New AssistentNavigator
    Me.CheckBox11 = New System.Windows.Forms.CheckBox
    Me.cbxZeugnisse = New System.Windows.Forms.CheckBox
    Me.cbxArchiv = New System.Windows.Forms.CheckBox
    Me.cbxVertretung1 = New System.Windows.Forms.CheckBox
    Me.cbxLehrer = New System.Windows.Forms.CheckBox
    Me.cbxAbteilungen = New System.Windows.Forms.CheckBox
    Me.btnHilfe = New System.Windows.Forms.Button
    Me.cbxStammdaten = New System.Windows.Forms.CheckBox
    Me.CheckBoxOrtsnamenTrennen = New System.Windows.Forms.CheckBox
    Me.SuspendLayout()
    '
    'OpenFileDialog1
    '
    Me.OpenFileDialog1.FileName = "OpenFileDialog1"
    '
    'Label3
    '
    Me.Label3.AutoSize = True
    Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label3.Location = New System.Drawing.Point(44, 9)
    Me.Label3.Name = "Label3"
    Me.Label3.Size = New System.Drawing.Size(0, 20)
    Me.Label3.TabIndex = 62
    '
    'AssistentNavigator1
    '
    Me.AssistentNavigator1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.AssistentNavigator1.BackColor = System.Drawing.SystemColors.Control
    Me.AssistentNavigator1.Location = New System.Drawing.Point(-1, 228)
    Me.AssistentNavigator1.Margin = New System.Windows.Forms.Padding(4)
    Me.AssistentNavigator1.Name = "AssistentNavigator1"
    Me.AssistentNavigator1.Size = New System.Drawing.Size(296, 37)
    Me.AssistentNavigator1.TabIndex = 60
    '
    'CheckBox11
    '
    Me.CheckBox11.AutoSize = True
    Me.CheckBox11.Location = New System.Drawing.Point(14, 132)
    Me.CheckBox11.Name = "CheckBox11"
    Me.CheckBox11.Size = New System.Drawing.Size(85, 17)
    Me.CheckBox11.TabIndex = 63
    Me.CheckBox11.Text = "Stammdaten"
    Me.CheckBox11.UseVisualStyleBackColor = True
    Me.CheckBox11.Visible = False
    '
    'cbxZeugnisse
    '
    Me.cbxZeugnisse.AutoSize = True
    Me.cbxZeugnisse.Location = New System.Drawing.Point(14, 155)
    Me.cbxZeugnisse.Name = "cbxZeugnisse"
    Me.cbxZeugnisse.Size = New System.Drawing.Size(75, 17)
    Me.cbxZeugnisse.TabIndex = 64
    Me.cbxZeugnisse.Text = "Zeugnisse"
    Me.cbxZeugnisse.UseVisualStyleBackColor = True
    Me.cbxZeugnisse.Visible = False
    '
    'cbxArchiv
    '
    Me.cbxArchiv.AutoSize = True
    Me.cbxArchiv.Location = New System.Drawing.Point(14, 178)
    Me.cbxArchiv.Name = "cbxArchiv"
    Me.cbxArchiv.Size = New System.Drawing.Size(56, 17)
    Me.cbxArchiv.TabIndex = 65
    Me.cbxArchiv.Text = "Archiv"
    Me.cbxArchiv.UseVisualStyleBackColor = True
    Me.cbxArchiv.Visible = False
    '
    'cbxVertretung1
    '
    Me.cbxVertretung1.AutoSize = True
    Me.cbxVertretung1.Location = New System.Drawing.Point(14, 201)
    Me.cbxVertretung1.Name = "cbxVertretung1"
    Me.cbxVertretung1.Size = New System.Drawing.Size(159, 17)
    Me.cbxVertretung1.TabIndex = 66
    Me.cbxVertretung1.Text = "Stundenplan und Vertretung"
    Me.cbxVertretung1.UseVisualStyleBackColor = True
    Me.cbxVertretung1.Visible = False
    '
    'cbxLehrer
    '
    Me.cbxLehrer.AutoSize = True
    Me.cbxLehrer.Location = New System.Drawing.Point(39, 62)
    Me.cbxLehrer.Name = "cbxLehrer"
    Me.cbxLehrer.Size = New System.Drawing.Size(94, 17)
    Me.cbxLehrer.TabIndex = 67
    Me.cbxLehrer.Text = "Personaldaten"
    Me.cbxLehrer.UseVisualStyleBackColor = True
    '
    'cbxAbteilungen
    '
    Me.cbxAbteilungen.AutoSize = True
    Me.cbxAbteilungen.Location = New System.Drawing.Point(39, 91)
    Me.cbxAbteilungen.Name = "cbxAbteilungen"
    Me.cbxAbteilungen.Size = New System.Drawing.Size(82, 17)
    Me.cbxAbteilungen.TabIndex = 68
    Me.cbxAbteilungen.Text = "Abteilungen"
    Me.cbxAbteilungen.UseVisualStyleBackColor = True
    '
    'btnHilfe
    '
    Me.btnHilfe.Location = New System.Drawing.Point(237, 2)
    Me.btnHilfe.Name = "btnHilfe"
    Me.btnHilfe.Size = New System.Drawing.Size(43, 27)
    Me.btnHilfe.TabIndex = 69
    Me.btnHilfe.Text = "?"
    Me.btnHilfe.UseVisualStyleBackColor = True
    '
    'cbxStammdaten
    '
    Me.cbxStammdaten.AutoSize = True
    Me.cbxStammdaten.Location = New System.Drawing.Point(39, 10)
    Me.cbxStammdaten.Name = "cbxStammdaten"
    Me.cbxStammdaten.Size = New System.Drawing.Size(85, 17)
    Me.cbxStammdaten.TabIndex = 70
    Me.cbxStammdaten.Text = "Stammdaten"
    Me.cbxStammdaten.UseVisualStyleBackColor = True
    '
    'CheckBoxOrtsnamenTrennen
    '
    Me.CheckBoxOrtsnamenTrennen.AutoSize = True
    Me.CheckBoxOrtsnamenTrennen.Checked = True
    Me.CheckBoxOrtsnamenTrennen.CheckState = System.Windows.Forms.CheckState.Checked
    Me.CheckBoxOrtsnamenTrennen.Location = New System.Drawing.Point(54, 29)
    Me.CheckBoxOrtsnamenTrennen.Name = "CheckBoxOrtsnamenTrennen"
    Me.CheckBoxOrtsnamenTrennen.Size = New System.Drawing.Size(212, 17)
    Me.CheckBoxOrtsnamenTrennen.TabIndex = 71
    Me.CheckBoxOrtsnamenTrennen.Text = "Ortsnamen in Ort und Teilort auftrennen"
    Me.CheckBoxOrtsnamenTrennen.UseVisualStyleBackColor = True
    '
    'Assi4
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.BackColor = System.Drawing.SystemColors.Control
    Me.ClientSize = New System.Drawing.Size(292, 273)
    Me.Controls.Add(Me.CheckBoxOrtsnamenTrennen)
    Me.Controls.Add(Me.cbxStammdaten)
    Me.Controls.Add(Me.btnHilfe)
    Me.Controls.Add(Me.cbxAbteilungen)
    Me.Controls.Add(Me.cbxLehrer)
    Me.Controls.Add(Me.cbxVertretung1)
    Me.Controls.Add(Me.cbxArchiv)
    Me.Controls.Add(Me.cbxZeugnisse)
    Me.Controls.Add(Me.CheckBox11)
    Me.Controls.Add(Me.Label3)
    Me.Controls.Add(Me.AssistentNavigator1)
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.MaximumSize = New System.Drawing.Size(300, 300)
    Me.MinimumSize = New System.Drawing.Size(300, 300)
    Me.Name = "Assi4"
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = "S-Plan-Export-Assistent"
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Friend WithEvents AssistentNavigator1 As RENDAVEX.AssistentNavigator
  Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
  Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
  Friend WithEvents Label3 As System.Windows.Forms.Label
  Friend WithEvents CheckBox11 As System.Windows.Forms.CheckBox
  Friend WithEvents cbxZeugnisse As System.Windows.Forms.CheckBox
  Friend WithEvents cbxArchiv As System.Windows.Forms.CheckBox
  Friend WithEvents cbxVertretung1 As System.Windows.Forms.CheckBox
  Friend WithEvents cbxLehrer As System.Windows.Forms.CheckBox
  Friend WithEvents cbxAbteilungen As System.Windows.Forms.CheckBox
  Friend WithEvents btnHilfe As System.Windows.Forms.Button
  Friend WithEvents cbxStammdaten As System.Windows.Forms.CheckBox
  Friend WithEvents CheckBoxOrtsnamenTrennen As System.Windows.Forms.CheckBox
End Class
