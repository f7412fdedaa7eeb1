<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmWin32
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
        Me.Label1 = New System.Windows.Forms.Label
        Me.twWMIs = New System.Windows.Forms.TreeView
        Me.cmObjects = New System.Windows.Forms.ComboBox
        Me.pgObject = New System.Windows.Forms.PropertyGrid
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(77, 15)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "WMI Name :"
        '
        'twWMIs
        '
        Me.twWMIs.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.twWMIs.Location = New System.Drawing.Point(15, 38)
        Me.twWMIs.Name = "twWMIs"
        Me.twWMIs.Size = New System.Drawing.Size(344, 416)
        Me.twWMIs.TabIndex = 4
        '
        'cmObjects
        '
        Me.cmObjects.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmObjects.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmObjects.FormattingEnabled = True
        Me.cmObjects.Location = New System.Drawing.Point(365, 38)
        Me.cmObjects.Name = "cmObjects"
        Me.cmObjects.Size = New System.Drawing.Size(300, 23)
        Me.cmObjects.TabIndex = 5
        '
        'pgObject
        '
        Me.pgObject.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pgObject.Location = New System.Drawing.Point(367, 67)
        Me.pgObject.Name = "pgObject"
        Me.pgObject.Size = New System.Drawing.Size(298, 387)
        Me.pgObject.TabIndex = 6
        '
        'frmWin32
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(676, 466)
        Me.Controls.Add(Me.pgObject)
        Me.Controls.Add(Me.cmObjects)
        Me.Controls.Add(Me.twWMIs)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Consolas", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.Name = "frmWin32"
        Me.Text = "Form1"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents twWMIs As System.Windows.Forms.TreeView
    Friend WithEvents cmObjects As System.Windows.Forms.ComboBox
    Friend WithEvents pgObject As System.Windows.Forms.PropertyGrid

End Class
