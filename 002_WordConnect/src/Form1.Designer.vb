<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.UiButton1 = New Janus.Windows.EditControls.UIButton
        Me.UiRadioButton1 = New Janus.Windows.EditControls.UIRadioButton
        Me.UiProgressBar1 = New Janus.Windows.EditControls.UIProgressBar
        Me.UiGroupBox1 = New Janus.Windows.EditControls.UIGroupBox
        Me.GridEX1 = New Janus.Windows.GridEX.GridEX
        Me.EditBox1 = New Janus.Windows.GridEX.EditControls.EditBox
        Me.UiCheckBox1 = New Janus.Windows.EditControls.UICheckBox
        CType(Me.UiGroupBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridEX1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'UiButton1
        '
        Me.UiButton1.Location = New System.Drawing.Point(225, 90)
        Me.UiButton1.Name = "UiButton1"
        Me.UiButton1.Size = New System.Drawing.Size(75, 23)
        Me.UiButton1.TabIndex = 0
        Me.UiButton1.Text = "UiButton1"
        '
        'UiRadioButton1
        '
        Me.UiRadioButton1.Location = New System.Drawing.Point(103, 199)
        Me.UiRadioButton1.Name = "UiRadioButton1"
        Me.UiRadioButton1.Size = New System.Drawing.Size(104, 23)
        Me.UiRadioButton1.TabIndex = 1
        Me.UiRadioButton1.Text = "UiRadioButton1"
        '
        'UiProgressBar1
        '
        Me.UiProgressBar1.Location = New System.Drawing.Point(118, 124)
        Me.UiProgressBar1.Name = "UiProgressBar1"
        Me.UiProgressBar1.Size = New System.Drawing.Size(75, 23)
        Me.UiProgressBar1.TabIndex = 2
        '
        'UiGroupBox1
        '
        Me.UiGroupBox1.Location = New System.Drawing.Point(51, 73)
        Me.UiGroupBox1.Name = "UiGroupBox1"
        Me.UiGroupBox1.Size = New System.Drawing.Size(200, 100)
        Me.UiGroupBox1.TabIndex = 3
        Me.UiGroupBox1.Text = "UiGroupBox1"
        '
        'GridEX1
        '
        Me.GridEX1.Location = New System.Drawing.Point(94, 328)
        Me.GridEX1.Name = "GridEX1"
        Me.GridEX1.Size = New System.Drawing.Size(400, 376)
        Me.GridEX1.TabIndex = 4
        '
        'EditBox1
        '
        Me.EditBox1.Location = New System.Drawing.Point(43, 257)
        Me.EditBox1.Name = "EditBox1"
        Me.EditBox1.Size = New System.Drawing.Size(100, 20)
        Me.EditBox1.TabIndex = 5
        '
        'UiCheckBox1
        '
        Me.UiCheckBox1.Location = New System.Drawing.Point(468, 157)
        Me.UiCheckBox1.Name = "UiCheckBox1"
        Me.UiCheckBox1.Size = New System.Drawing.Size(104, 23)
        Me.UiCheckBox1.TabIndex = 6
        Me.UiCheckBox1.Text = "UiCheckBox1"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(800, 450)
        Me.Controls.Add(Me.UiCheckBox1)
        Me.Controls.Add(Me.EditBox1)
        Me.Controls.Add(Me.GridEX1)
        Me.Controls.Add(Me.UiGroupBox1)
        Me.Controls.Add(Me.UiProgressBar1)
        Me.Controls.Add(Me.UiRadioButton1)
        Me.Controls.Add(Me.UiButton1)
        Me.Name = "Form1"
        Me.Text = "Form1"
        CType(Me.UiGroupBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridEX1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents UiButton1 As Janus.Windows.EditControls.UIButton
    Friend WithEvents UiRadioButton1 As Janus.Windows.EditControls.UIRadioButton
    Friend WithEvents UiProgressBar1 As Janus.Windows.EditControls.UIProgressBar
    Friend WithEvents UiGroupBox1 As Janus.Windows.EditControls.UIGroupBox
    Friend WithEvents GridEX1 As Janus.Windows.GridEX.GridEX
    Friend WithEvents EditBox1 As Janus.Windows.GridEX.EditControls.EditBox
    Friend WithEvents UiCheckBox1 As Janus.Windows.EditControls.UICheckBox

End Class
