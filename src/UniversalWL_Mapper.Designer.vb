<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UniversalWL_Mapper
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        If disposing Then frm.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UniversalWL_Mapper))
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btnHilfe = New System.Windows.Forms.Button()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.SplanSource = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ButtonFertig = New System.Windows.Forms.Button()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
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
        'btnHilfe
        '
        Me.btnHilfe.Location = New System.Drawing.Point(12, 234)
        Me.btnHilfe.Name = "btnHilfe"
        Me.btnHilfe.Size = New System.Drawing.Size(43, 27)
        Me.btnHilfe.TabIndex = 69
        Me.btnHilfe.Text = "?"
        Me.btnHilfe.UseVisualStyleBackColor = True
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.SplanSource})
        Me.DataGridView1.Location = New System.Drawing.Point(12, 6)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.Size = New System.Drawing.Size(568, 210)
        Me.DataGridView1.TabIndex = 71
        '
        'SplanSource
        '
        Me.SplanSource.HeaderText = "SplanSource"
        Me.SplanSource.Name = "SplanSource"
        '
        'ButtonFertig
        '
        Me.ButtonFertig.Location = New System.Drawing.Point(463, 234)
        Me.ButtonFertig.Name = "ButtonFertig"
        Me.ButtonFertig.Size = New System.Drawing.Size(117, 27)
        Me.ButtonFertig.TabIndex = 72
        Me.ButtonFertig.Text = "Fertig"
        Me.ButtonFertig.UseVisualStyleBackColor = True
        '
        'UniversalWL_Mapper
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(592, 273)
        Me.Controls.Add(Me.ButtonFertig)
        Me.Controls.Add(Me.DataGridView1)
        Me.Controls.Add(Me.btnHilfe)
        Me.Controls.Add(Me.Label3)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximumSize = New System.Drawing.Size(600, 300)
        Me.MinimumSize = New System.Drawing.Size(300, 300)
        Me.Name = "Assi5"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "S-Plan-Export-Assistent"
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents AssistentNavigator1 As RENDAVEX.AssistentNavigator
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnHilfe As System.Windows.Forms.Button
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents SplanSource As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ButtonFertig As System.Windows.Forms.Button
    Friend WithEvents cbxWL_Profil As System.Windows.Forms.DataGridViewComboBoxColumn
End Class
