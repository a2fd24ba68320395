<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FindGL
    Inherits FindWind

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.vochtype = New System.Windows.Forms.TextBox()
        Me.brancode = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'vochtype
        '
        Me.vochtype.Dock = System.Windows.Forms.DockStyle.Top
        Me.vochtype.Name = "vochtype"
        Me.vochtype.ReadOnly = True
        Me.vochtype.TabStop = False
        '
        'brancode
        '
        Me.brancode.Dock = System.Windows.Forms.DockStyle.Top
        Me.brancode.Name = "brancode"
        Me.brancode.ReadOnly = True
        Me.brancode.TabStop = False
        '
        'FindGL
        '
        Me.Controls.Add(Me.vochtype)
        Me.Controls.Add(Me.brancode)
        Me.Name = "FindGL"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents vochtype As System.Windows.Forms.TextBox
    Friend WithEvents brancode As System.Windows.Forms.TextBox
End Class
