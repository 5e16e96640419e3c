<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
        Me.SB = New System.Windows.Forms.TextBox
        Me.GoB = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.transText = New System.Windows.Forms.RichTextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'SB
        '
        Me.SB.Font = New System.Drawing.Font("Saysettha OT", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.SB.Location = New System.Drawing.Point(15, 36)
        Me.SB.Name = "SB"
        Me.SB.Size = New System.Drawing.Size(192, 30)
        Me.SB.TabIndex = 19
        '
        'GoB
        '
        Me.GoB.BackColor = System.Drawing.SystemColors.Control
        Me.GoB.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GoB.Location = New System.Drawing.Point(213, 36)
        Me.GoB.Name = "GoB"
        Me.GoB.Size = New System.Drawing.Size(112, 32)
        Me.GoB.TabIndex = 20
        Me.GoB.Text = "Translate"
        Me.GoB.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.Label1.Location = New System.Drawing.Point(13, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(194, 24)
        Me.Label1.TabIndex = 18
        Me.Label1.Text = "Search for Lao or English:"
        '
        'transText
        '
        Me.transText.AcceptsTab = True
        Me.transText.Font = New System.Drawing.Font("Saysettha OT", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.transText.Location = New System.Drawing.Point(12, 95)
        Me.transText.Name = "transText"
        Me.transText.ReadOnly = True
        Me.transText.Size = New System.Drawing.Size(313, 245)
        Me.transText.TabIndex = 21
        Me.transText.Text = ""
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(13, 79)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(68, 16)
        Me.Label2.TabIndex = 22
        Me.Label2.Text = "Defination"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(339, 352)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.transText)
        Me.Controls.Add(Me.SB)
        Me.Controls.Add(Me.GoB)
        Me.Controls.Add(Me.Label1)
        Me.Name = "Form1"
        Me.Text = "Lao<-->English Dictionary"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents SB As System.Windows.Forms.TextBox
    Friend WithEvents GoB As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents transText As System.Windows.Forms.RichTextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label

End Class
