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
        Me.Label1 = New System.Windows.Forms.Label
        Me.lstSuggestions = New System.Windows.Forms.ListBox
        Me.bChange = New System.Windows.Forms.Button
        Me.bIgnore = New System.Windows.Forms.Button
        Me.PBar = New System.Windows.Forms.ProgressBar
        Me.Label3 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(11, 7)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(95, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Not in dictionary:"
        '
        'lstSuggestions
        '
        Me.lstSuggestions.Location = New System.Drawing.Point(14, 27)
        Me.lstSuggestions.Name = "lstSuggestions"
        Me.lstSuggestions.Size = New System.Drawing.Size(206, 95)
        Me.lstSuggestions.TabIndex = 1
        '
        'bChange
        '
        Me.bChange.Location = New System.Drawing.Point(14, 128)
        Me.bChange.Name = "bChange"
        Me.bChange.Size = New System.Drawing.Size(75, 23)
        Me.bChange.TabIndex = 2
        Me.bChange.Text = "Change"
        Me.bChange.UseVisualStyleBackColor = True
        '
        'bIgnore
        '
        Me.bIgnore.Location = New System.Drawing.Point(145, 128)
        Me.bIgnore.Name = "bIgnore"
        Me.bIgnore.Size = New System.Drawing.Size(75, 23)
        Me.bIgnore.TabIndex = 3
        Me.bIgnore.Text = "Ignore"
        Me.bIgnore.UseVisualStyleBackColor = True
        '
        'PBar
        '
        Me.PBar.Location = New System.Drawing.Point(14, 157)
        Me.PBar.Name = "PBar"
        Me.PBar.Size = New System.Drawing.Size(206, 23)
        Me.PBar.TabIndex = 4
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(11, 185)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(0, 13)
        Me.Label3.TabIndex = 5
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(235, 205)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.PBar)
        Me.Controls.Add(Me.bIgnore)
        Me.Controls.Add(Me.bChange)
        Me.Controls.Add(Me.lstSuggestions)
        Me.Controls.Add(Me.Label1)
        Me.Name = "Form1"
        Me.Text = "Lao Spell Checker"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lstSuggestions As System.Windows.Forms.ListBox
    Friend WithEvents bChange As System.Windows.Forms.Button
    Friend WithEvents bIgnore As System.Windows.Forms.Button
    Friend WithEvents PBar As System.Windows.Forms.ProgressBar
    Friend WithEvents Label3 As System.Windows.Forms.Label

End Class
