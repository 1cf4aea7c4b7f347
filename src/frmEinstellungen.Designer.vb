<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEinstellungen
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
        Me.dgxfix = New System.Windows.Forms.DataGridView
        Me.dgToleranzen = New System.Windows.Forms.DataGridView
        Me.btToleranzendefinieren = New System.Windows.Forms.Button
        Me.btToluebernehmen = New System.Windows.Forms.Button
        Me.btTolAbbrechen = New System.Windows.Forms.Button
        Me.btSaveClose = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Panel1 = New System.Windows.Forms.Panel
        CType(Me.dgxfix, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgToleranzen, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'dgxfix
        '
        Me.dgxfix.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgxfix.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgxfix.Location = New System.Drawing.Point(9, 109)
        Me.dgxfix.Margin = New System.Windows.Forms.Padding(2)
        Me.dgxfix.Name = "dgxfix"
        Me.dgxfix.RowTemplate.Height = 24
        Me.dgxfix.Size = New System.Drawing.Size(1223, 411)
        Me.dgxfix.TabIndex = 0
        '
        'dgToleranzen
        '
        Me.dgToleranzen.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgToleranzen.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgToleranzen.Location = New System.Drawing.Point(9, 538)
        Me.dgToleranzen.Margin = New System.Windows.Forms.Padding(2)
        Me.dgToleranzen.Name = "dgToleranzen"
        Me.dgToleranzen.RowTemplate.Height = 24
        Me.dgToleranzen.Size = New System.Drawing.Size(1223, 381)
        Me.dgToleranzen.TabIndex = 1
        Me.dgToleranzen.Visible = False
        '
        'btToleranzendefinieren
        '
        Me.btToleranzendefinieren.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btToleranzendefinieren.Location = New System.Drawing.Point(1236, 109)
        Me.btToleranzendefinieren.Margin = New System.Windows.Forms.Padding(2)
        Me.btToleranzendefinieren.Name = "btToleranzendefinieren"
        Me.btToleranzendefinieren.Size = New System.Drawing.Size(104, 47)
        Me.btToleranzendefinieren.TabIndex = 2
        Me.btToleranzendefinieren.Text = "Toleranz definieren"
        Me.btToleranzendefinieren.UseVisualStyleBackColor = True
        '
        'btToluebernehmen
        '
        Me.btToluebernehmen.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btToluebernehmen.Location = New System.Drawing.Point(1239, 550)
        Me.btToluebernehmen.Margin = New System.Windows.Forms.Padding(2)
        Me.btToluebernehmen.Name = "btToluebernehmen"
        Me.btToluebernehmen.Size = New System.Drawing.Size(104, 30)
        Me.btToluebernehmen.TabIndex = 3
        Me.btToluebernehmen.Text = "Übernehmen"
        Me.btToluebernehmen.UseVisualStyleBackColor = True
        Me.btToluebernehmen.Visible = False
        '
        'btTolAbbrechen
        '
        Me.btTolAbbrechen.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btTolAbbrechen.Location = New System.Drawing.Point(1239, 592)
        Me.btTolAbbrechen.Margin = New System.Windows.Forms.Padding(2)
        Me.btTolAbbrechen.Name = "btTolAbbrechen"
        Me.btTolAbbrechen.Size = New System.Drawing.Size(103, 29)
        Me.btTolAbbrechen.TabIndex = 4
        Me.btTolAbbrechen.Text = "Abbrechen"
        Me.btTolAbbrechen.UseVisualStyleBackColor = True
        Me.btTolAbbrechen.Visible = False
        '
        'btSaveClose
        '
        Me.btSaveClose.Location = New System.Drawing.Point(9, 10)
        Me.btSaveClose.Margin = New System.Windows.Forms.Padding(2)
        Me.btSaveClose.Name = "btSaveClose"
        Me.btSaveClose.Size = New System.Drawing.Size(172, 25)
        Me.btSaveClose.TabIndex = 5
        Me.btSaveClose.Text = "Speichern und schliessen"
        Me.btSaveClose.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Panel1)
        Me.GroupBox1.Location = New System.Drawing.Point(195, 11)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox1.Size = New System.Drawing.Size(346, 77)
        Me.GroupBox1.TabIndex = 6
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Vorschau"
        '
        'Panel1
        '
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(2, 15)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(342, 60)
        Me.Panel1.TabIndex = 0
        '
        'frmEinstellungen
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1380, 930)
        Me.ControlBox = False
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btSaveClose)
        Me.Controls.Add(Me.btTolAbbrechen)
        Me.Controls.Add(Me.btToluebernehmen)
        Me.Controls.Add(Me.btToleranzendefinieren)
        Me.Controls.Add(Me.dgToleranzen)
        Me.Controls.Add(Me.dgxfix)
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MinimumSize = New System.Drawing.Size(830, 500)
        Me.Name = "frmEinstellungen"
        Me.ShowInTaskbar = False
        Me.Text = "Einstellungen"
        CType(Me.dgxfix, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgToleranzen, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents dgxfix As System.Windows.Forms.DataGridView
    Friend WithEvents dgToleranzen As System.Windows.Forms.DataGridView
    Friend WithEvents btToleranzendefinieren As System.Windows.Forms.Button
    Friend WithEvents btToluebernehmen As System.Windows.Forms.Button
    Friend WithEvents btTolAbbrechen As System.Windows.Forms.Button
    Friend WithEvents btSaveClose As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
End Class
