<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FindWind
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.helpgrid = New System.Windows.Forms.DataGridView()
        Me.findtext = New System.Windows.Forms.TextBox()
        CType(Me.helpgrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'helpgrid
        '
        Me.helpgrid.AllowUserToAddRows = False
        Me.helpgrid.AllowUserToDeleteRows = False
        Me.helpgrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.helpgrid.Name = "helpgrid"
        Me.helpgrid.ReadOnly = True
        Me.helpgrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.helpgrid.TabIndex = 1
        '
        'findtext
        '
        Me.findtext.Dock = System.Windows.Forms.DockStyle.Top
        Me.findtext.Name = "findtext"
        Me.findtext.TabIndex = 0
        '
        'FindWind
        '
        Me.ClientSize = New System.Drawing.Size(600, 400)
        Me.Controls.Add(Me.helpgrid)
        Me.Controls.Add(Me.findtext)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FindWind"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        CType(Me.helpgrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents helpgrid As System.Windows.Forms.DataGridView
    Friend WithEvents findtext As System.Windows.Forms.TextBox
End Class
