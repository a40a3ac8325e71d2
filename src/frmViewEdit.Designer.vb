<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmViewEdit
#Region "Windows Form Designer generated code "
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents RichTextBox1 As System.Windows.Forms.RichTextBox
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmViewEdit))
        Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.ToolTip1.Active = True
        Me.RichTextBox1 = New System.Windows.Forms.RichTextBox
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Text = "View/Edit SOLRAZO File"
        Me.ClientSize = New System.Drawing.Size(626, 225)
        Me.Location = New System.Drawing.Point(3, 99)
        Me.Icon = CType(resources.GetObject("frmViewEdit.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ControlBox = True
        Me.Enabled = True
        Me.KeyPreview = False
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.HelpButton = False
        Me.WindowState = System.Windows.Forms.FormWindowState.Normal
        Me.Name = "frmViewEdit"
        Me.RichTextBox1.Size = New System.Drawing.Size(619, 221)
        Me.RichTextBox1.Location = New System.Drawing.Point(4, 2)
        Me.RichTextBox1.TabIndex = 0
        Me.RichTextBox1.Name = "RichTextBox1"
        Me.Controls.Add(RichTextBox1)
    End Sub
#End Region 
End Class
