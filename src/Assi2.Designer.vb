<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Assi2
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Assi2))
        Me.Label4 = New System.Windows.Forms.Label
        Me.tbxSplan = New System.Windows.Forms.TextBox
        Me.btnBF = New System.Windows.Forms.Button
        Me.tbxsb30 = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.btnSb30 = New System.Windows.Forms.Button
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.Label3 = New System.Windows.Forms.Label
        Me.AssistentNavigator1 = New RENDAVEX.AssistentNavigator
        Me.tbxMasterschool = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.btnMasterschool = New System.Windows.Forms.Button
        Me.rbtMARS = New System.Windows.Forms.RadioButton
        Me.rbtDEL = New System.Windows.Forms.RadioButton
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label4.Location = New System.Drawing.Point(29, 40)
        Me.Label4.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(176, 18)
        Me.Label4.TabIndex = 46
        Me.Label4.Text = "Pfad S-Plan-Verzeichnis:"
        '
        'tbxSplan
        '
        Me.tbxSplan.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbxSplan.Location = New System.Drawing.Point(31, 59)
        Me.tbxSplan.Margin = New System.Windows.Forms.Padding(2)
        Me.tbxSplan.Name = "tbxSplan"
        Me.tbxSplan.Size = New System.Drawing.Size(233, 22)
        Me.tbxSplan.TabIndex = 47
        Me.tbxSplan.Text = "C:\SPLAN"
        '
        'btnBF
        '
        Me.btnBF.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.btnBF.Location = New System.Drawing.Point(208, 38)
        Me.btnBF.Name = "btnBF"
        Me.btnBF.Size = New System.Drawing.Size(56, 20)
        Me.btnBF.TabIndex = 45
        Me.btnBF.Text = "Suchen"
        Me.btnBF.UseVisualStyleBackColor = False
        '
        'tbxsb30
        '
        Me.tbxsb30.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbxsb30.Location = New System.Drawing.Point(31, 108)
        Me.tbxsb30.Margin = New System.Windows.Forms.Padding(2)
        Me.tbxsb30.Name = "tbxsb30"
        Me.tbxsb30.Size = New System.Drawing.Size(233, 22)
        Me.tbxsb30.TabIndex = 57
        Me.tbxsb30.Text = "C:\Programme\sb37\sb30.exe"
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label6.Location = New System.Drawing.Point(29, 90)
        Me.Label6.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(176, 18)
        Me.Label6.TabIndex = 58
        Me.Label6.Text = "Pfad zur Superbase sb30.exe :"
        '
        'btnSb30
        '
        Me.btnSb30.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.btnSb30.Location = New System.Drawing.Point(208, 88)
        Me.btnSb30.Name = "btnSb30"
        Me.btnSb30.Size = New System.Drawing.Size(56, 20)
        Me.btnSb30.TabIndex = 56
        Me.btnSb30.Text = "Suchen"
        Me.btnSb30.UseVisualStyleBackColor = False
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
        Me.Label3.Size = New System.Drawing.Size(175, 20)
        Me.Label3.TabIndex = 62
        Me.Label3.Text = "Verzeichnis-Auswahl"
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
        'tbxMasterschool
        '
        Me.tbxMasterschool.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbxMasterschool.Location = New System.Drawing.Point(31, 157)
        Me.tbxMasterschool.Margin = New System.Windows.Forms.Padding(2)
        Me.tbxMasterschool.Name = "tbxMasterschool"
        Me.tbxMasterschool.Size = New System.Drawing.Size(233, 22)
        Me.tbxMasterschool.TabIndex = 64
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label7.Location = New System.Drawing.Point(29, 138)
        Me.Label7.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(176, 18)
        Me.Label7.TabIndex = 65
        Me.Label7.Text = "Speicherpfad Exportdateien"
        '
        'btnMasterschool
        '
        Me.btnMasterschool.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.btnMasterschool.Location = New System.Drawing.Point(208, 136)
        Me.btnMasterschool.Name = "btnMasterschool"
        Me.btnMasterschool.Size = New System.Drawing.Size(56, 20)
        Me.btnMasterschool.TabIndex = 63
        Me.btnMasterschool.Text = "Suchen"
        Me.btnMasterschool.UseVisualStyleBackColor = False
        '
        'rbtMARS
        '
        Me.rbtMARS.AutoSize = True
        Me.rbtMARS.Checked = True
        Me.rbtMARS.Location = New System.Drawing.Point(81, 184)
        Me.rbtMARS.Name = "rbtMARS"
        Me.rbtMARS.Size = New System.Drawing.Size(74, 17)
        Me.rbtMARS.TabIndex = 67
        Me.rbtMARS.TabStop = True
        Me.rbtMARS.Text = "MARS456"
        Me.rbtMARS.UseVisualStyleBackColor = True
        Me.rbtMARS.Visible = False
        '
        'rbtDEL
        '
        Me.rbtDEL.AutoSize = True
        Me.rbtDEL.Location = New System.Drawing.Point(81, 207)
        Me.rbtDEL.Name = "rbtDEL"
        Me.rbtDEL.Size = New System.Drawing.Size(67, 17)
        Me.rbtDEL.TabIndex = 66
        Me.rbtDEL.Text = "DELETE"
        Me.rbtDEL.UseVisualStyleBackColor = True
        Me.rbtDEL.Visible = False
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label2.Location = New System.Drawing.Point(155, 210)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(126, 18)
        Me.Label2.TabIndex = 69
        Me.Label2.Text = "(Versionen bis 10.9HF4)"
        Me.Label2.Visible = False
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label1.Location = New System.Drawing.Point(13, 191)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(56, 29)
        Me.Label1.TabIndex = 70
        Me.Label1.Text = "Passwort Tabellen"
        Me.Label1.Visible = False
        '
        'Assi2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(292, 273)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.rbtMARS)
        Me.Controls.Add(Me.rbtDEL)
        Me.Controls.Add(Me.tbxMasterschool)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.btnMasterschool)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.AssistentNavigator1)
        Me.Controls.Add(Me.tbxsb30)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.btnSb30)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.tbxSplan)
        Me.Controls.Add(Me.btnBF)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximumSize = New System.Drawing.Size(300, 300)
        Me.MinimumSize = New System.Drawing.Size(300, 300)
        Me.Name = "Assi2"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "S-Plan-Export-Assistent"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents tbxSplan As System.Windows.Forms.TextBox
    Friend WithEvents btnBF As System.Windows.Forms.Button
    Friend WithEvents tbxsb30 As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents btnSb30 As System.Windows.Forms.Button
    Friend WithEvents AssistentNavigator1 As AssistentNavigator
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents tbxMasterschool As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents btnMasterschool As System.Windows.Forms.Button
    Friend WithEvents rbtMARS As System.Windows.Forms.RadioButton
    Friend WithEvents rbtDEL As System.Windows.Forms.RadioButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
