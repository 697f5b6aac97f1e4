<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class formEditor
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents optContact As Janus.Windows.EditControls.UIRadioButton
    Friend WithEvents optLabel As Janus.Windows.EditControls.UIRadioButton
    Friend WithEvents optMyRecord As Janus.Windows.EditControls.UIRadioButton
    Friend WithEvents Grid As Janus.Windows.GridEX.GridEX

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(formEditor))
        Me.Grid = New Janus.Windows.GridEX.GridEX
        Me.optContact = New Janus.Windows.EditControls.UIRadioButton
        Me.optLabel = New Janus.Windows.EditControls.UIRadioButton
        Me.optMyRecord = New Janus.Windows.EditControls.UIRadioButton
        Me.Label1 = New System.Windows.Forms.Label
        CType(Me.Grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Grid
        '
        Me.Grid.AllowCardSizing = False
        Me.Grid.AllowColumnDrag = False
        Me.Grid.AllowEdit = Janus.Windows.GridEX.InheritableBoolean.[False]
        Me.Grid.ColumnAutoResize = True
        Me.Grid.FilterMode = Janus.Windows.GridEX.FilterMode.Automatic
        Me.Grid.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Grid.GroupByBoxVisible = False
        Me.Grid.Location = New System.Drawing.Point(8, 24)
        Me.Grid.Name = "Grid"
        Me.Grid.Size = New System.Drawing.Size(304, 328)
        Me.Grid.TabIndex = 0
        '
        'optContact
        '
        Me.optContact.BackColor = System.Drawing.Color.Transparent
        Me.optContact.Checked = True
        Me.optContact.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optContact.Location = New System.Drawing.Point(8, 355)
        Me.optContact.Name = "optContact"
        Me.optContact.Size = New System.Drawing.Size(72, 23)
        Me.optContact.TabIndex = 3
        Me.optContact.TabStop = True
        Me.optContact.Text = "Kontakt"
        '
        'optLabel
        '
        Me.optLabel.BackColor = System.Drawing.Color.Transparent
        Me.optLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optLabel.Location = New System.Drawing.Point(84, 355)
        Me.optLabel.Name = "optLabel"
        Me.optLabel.Size = New System.Drawing.Size(88, 23)
        Me.optLabel.TabIndex = 4
        Me.optLabel.Text = "Beschriftung"
        '
        'optMyRecord
        '
        Me.optMyRecord.BackColor = System.Drawing.Color.Transparent
        Me.optMyRecord.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optMyRecord.Location = New System.Drawing.Point(184, 355)
        Me.optMyRecord.Name = "optMyRecord"
        Me.optMyRecord.Size = New System.Drawing.Size(128, 23)
        Me.optMyRecord.TabIndex = 5
        Me.optMyRecord.Text = "Persönl. Datensatz"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(8, 6)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(296, 16)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Bitte Doppelklicken um das Feld einzufügen"
        '
        'formEditor
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(322, 384)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.optMyRecord)
        Me.Controls.Add(Me.optLabel)
        Me.Controls.Add(Me.optContact)
        Me.Controls.Add(Me.Grid)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "formEditor"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Editor"
        Me.TopMost = True
        CType(Me.Grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label

End Class
