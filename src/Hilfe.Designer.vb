<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Hilfe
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Hilfe))
        Me.Button1 = New System.Windows.Forms.Button
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.cbxStammdaten = New System.Windows.Forms.CheckBox
        Me.cbxAbteilungen = New System.Windows.Forms.CheckBox
        Me.cbxLehrer = New System.Windows.Forms.CheckBox
        Me.RichTextBox1 = New System.Windows.Forms.RichTextBox
        Me.RichTextBox2 = New System.Windows.Forms.RichTextBox
        Me.RichTextBox3 = New System.Windows.Forms.RichTextBox
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.Location = New System.Drawing.Point(464, 319)
        Me.Button1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(131, 38)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "OK"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(31, 17)
        Me.TextBox1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(564, 26)
        Me.TextBox1.TabIndex = 1
        Me.TextBox1.Text = "Auswahlmöglichkeiten S-Plan Datenimport"
        '
        'cbxStammdaten
        '
        Me.cbxStammdaten.AutoSize = True
        Me.cbxStammdaten.Checked = True
        Me.cbxStammdaten.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbxStammdaten.Location = New System.Drawing.Point(31, 60)
        Me.cbxStammdaten.Name = "cbxStammdaten"
        Me.cbxStammdaten.Size = New System.Drawing.Size(130, 24)
        Me.cbxStammdaten.TabIndex = 73
        Me.cbxStammdaten.Text = "Stammdaten"
        Me.cbxStammdaten.UseVisualStyleBackColor = True
        '
        'cbxAbteilungen
        '
        Me.cbxAbteilungen.AutoSize = True
        Me.cbxAbteilungen.Checked = True
        Me.cbxAbteilungen.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbxAbteilungen.Location = New System.Drawing.Point(31, 236)
        Me.cbxAbteilungen.Name = "cbxAbteilungen"
        Me.cbxAbteilungen.Size = New System.Drawing.Size(124, 24)
        Me.cbxAbteilungen.TabIndex = 72
        Me.cbxAbteilungen.Text = "Abteilungen"
        Me.cbxAbteilungen.UseVisualStyleBackColor = True
        Me.cbxAbteilungen.Visible = False
        '
        'cbxLehrer
        '
        Me.cbxLehrer.AutoSize = True
        Me.cbxLehrer.Checked = True
        Me.cbxLehrer.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbxLehrer.Location = New System.Drawing.Point(31, 151)
        Me.cbxLehrer.Name = "cbxLehrer"
        Me.cbxLehrer.Size = New System.Drawing.Size(144, 24)
        Me.cbxLehrer.TabIndex = 71
        Me.cbxLehrer.Text = "Personaldaten"
        Me.cbxLehrer.UseVisualStyleBackColor = True
        '
        'RichTextBox1
        '
        Me.RichTextBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RichTextBox1.Location = New System.Drawing.Point(200, 60)
        Me.RichTextBox1.Name = "RichTextBox1"
        Me.RichTextBox1.Size = New System.Drawing.Size(395, 86)
        Me.RichTextBox1.TabIndex = 74
        Me.RichTextBox1.Text = resources.GetString("RichTextBox1.Text")
        '
        'RichTextBox2
        '
        Me.RichTextBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RichTextBox2.Location = New System.Drawing.Point(200, 152)
        Me.RichTextBox2.Name = "RichTextBox2"
        Me.RichTextBox2.Size = New System.Drawing.Size(395, 64)
        Me.RichTextBox2.TabIndex = 75
        Me.RichTextBox2.Text = "Durch aktivieren der Personaldaten werden alle Lehrerdaten importiert. Wenn Ihnen e" & _
            "in aktuell gültiges .ese Paket vorliegt, können Sie auf einen Personaldatenimpor" & _
            "t verzichten."
        '
        'RichTextBox3
        '
        Me.RichTextBox3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RichTextBox3.Location = New System.Drawing.Point(200, 236)
        Me.RichTextBox3.Name = "RichTextBox3"
        Me.RichTextBox3.Size = New System.Drawing.Size(395, 64)
        Me.RichTextBox3.TabIndex = 76
        Me.RichTextBox3.Text = "Der Export von Abteilungen kann unter Umständen bei Gymnasien zu Problemen führen" & _
            ". Sie können den Export jedoch mehrmals durchführen."
        Me.RichTextBox3.Visible = False
        '
        'Hilfe
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(624, 382)
        Me.Controls.Add(Me.RichTextBox3)
        Me.Controls.Add(Me.RichTextBox2)
        Me.Controls.Add(Me.RichTextBox1)
        Me.Controls.Add(Me.cbxStammdaten)
        Me.Controls.Add(Me.cbxAbteilungen)
        Me.Controls.Add(Me.cbxLehrer)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.Button1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "Hilfe"
        Me.Text = "Hilfe"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents cbxStammdaten As System.Windows.Forms.CheckBox
    Friend WithEvents cbxAbteilungen As System.Windows.Forms.CheckBox
    Friend WithEvents cbxLehrer As System.Windows.Forms.CheckBox
    Friend WithEvents RichTextBox1 As System.Windows.Forms.RichTextBox
    Friend WithEvents RichTextBox2 As System.Windows.Forms.RichTextBox
    Friend WithEvents RichTextBox3 As System.Windows.Forms.RichTextBox
End Class
