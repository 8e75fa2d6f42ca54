<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UniversalTrans_Mapper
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UniversalTrans_Mapper))
        Me.Label3 = New System.Windows.Forms.Label
        Me.DataGridView1 = New System.Windows.Forms.DataGridView
        Me.SplanSource = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Wohnort = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Ortsteil = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ButtonFertig = New System.Windows.Forms.Button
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
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGridView1.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCellsExceptHeader
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.SplanSource, Me.Wohnort, Me.Ortsteil})
        Me.DataGridView1.Location = New System.Drawing.Point(12, 6)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.Size = New System.Drawing.Size(568, 210)
        Me.DataGridView1.TabIndex = 71
        '
        'SplanSource
        '
        Me.SplanSource.HeaderText = "SplanSource"
        Me.SplanSource.Name = "SplanSource"
        Me.SplanSource.Width = 5
        '
        'Wohnort
        '
        Me.Wohnort.HeaderText = "Wohnort SVP"
        Me.Wohnort.Name = "Wohnort"
        Me.Wohnort.Width = 5
        '
        'Ortsteil
        '
        Me.Ortsteil.HeaderText = "Ortsteil SVP"
        Me.Ortsteil.Name = "Ortsteil"
        Me.Ortsteil.Width = 5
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
        'UniversalTrans_Mapper
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(592, 273)
        Me.Controls.Add(Me.ButtonFertig)
        Me.Controls.Add(Me.DataGridView1)
        Me.Controls.Add(Me.Label3)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximumSize = New System.Drawing.Size(600, 300)
        Me.MinimumSize = New System.Drawing.Size(300, 300)
        Me.Name = "UniversalTrans_Mapper"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "S-Plan-Export-Assistent"
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents AssistentNavigator1 As RENDAVEX.AssistentNavigator
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents ButtonFertig As System.Windows.Forms.Button
    Friend WithEvents SplanSource As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Wohnort As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Ortsteil As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
