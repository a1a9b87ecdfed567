<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class workingdlg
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(workingdlg))
        Me.L = New System.Windows.Forms.Label()
        Me.okB = New System.Windows.Forms.Button()
        Me.openB = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'L
        '
        Me.L.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.L.Location = New System.Drawing.Point(12, 9)
        Me.L.Name = "L"
        Me.L.Size = New System.Drawing.Size(337, 103)
        Me.L.TabIndex = 1
        Me.L.Text = "Bingo2EXE is working..."
        '
        'okB
        '
        Me.okB.Location = New System.Drawing.Point(272, 115)
        Me.okB.Name = "okB"
        Me.okB.Size = New System.Drawing.Size(75, 23)
        Me.okB.TabIndex = 2
        Me.okB.Text = "OK"
        Me.okB.UseVisualStyleBackColor = True
        '
        'openB
        '
        Me.openB.Location = New System.Drawing.Point(29, 115)
        Me.openB.Name = "openB"
        Me.openB.Size = New System.Drawing.Size(155, 23)
        Me.openB.TabIndex = 3
        Me.openB.Text = "Run EXE now"
        Me.openB.UseVisualStyleBackColor = True
        '
        'workingdlg
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(361, 146)
        Me.ControlBox = False
        Me.Controls.Add(Me.openB)
        Me.Controls.Add(Me.okB)
        Me.Controls.Add(Me.L)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "workingdlg"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Bingo2EXE"
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents L As System.Windows.Forms.Label
    Friend WithEvents okB As System.Windows.Forms.Button
    Friend WithEvents openB As System.Windows.Forms.Button
End Class
