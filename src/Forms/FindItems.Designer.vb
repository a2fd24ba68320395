<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FindItems
    Inherits FindWind

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.finditemcode = New System.Windows.Forms.TextBox()
        Me.brancode = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'findtext
        '
        Me.findtext.Visible = False
        '
        'finditemcode
        '
        Me.finditemcode.Dock = System.Windows.Forms.DockStyle.Top
        Me.finditemcode.Name = "finditemcode"
        Me.finditemcode.TabIndex = 0
        '
        'brancode
        '
        Me.brancode.Dock = System.Windows.Forms.DockStyle.Top
        Me.brancode.Name = "brancode"
        Me.brancode.ReadOnly = True
        Me.brancode.TabStop = False
        '
        'FindItems
        '
        Me.Controls.Add(Me.finditemcode)
        Me.Controls.Add(Me.brancode)
        Me.Name = "FindItems"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents finditemcode As System.Windows.Forms.TextBox
    Friend WithEvents brancode As System.Windows.Forms.TextBox
End Class
