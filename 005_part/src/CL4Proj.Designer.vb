Partial Class CL4Proj
	Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Friend WithEvents tvProject As System.Windows.Forms.TreeView
	Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
	Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Me.tvProject = New System.Windows.Forms.TreeView
		Me.ContextMenu1 = New System.Windows.Forms.ContextMenu
		Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
		Me.SuspendLayout()
		'
		'tvProject
		'
		Me.tvProject.ContextMenu = Me.ContextMenu1
		Me.tvProject.Dock = System.Windows.Forms.DockStyle.Fill
		Me.tvProject.ImageIndex = -1
		Me.tvProject.Name = "tvProject"
		Me.tvProject.SelectedImageIndex = -1
		Me.tvProject.Size = New System.Drawing.Size(292, 326)
		Me.tvProject.TabIndex = 0
		'
		'ImageList1
		'
		Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
		Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
		Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
		'
		'CL4Proj
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(292, 326)
		Me.ControlBox = False
		Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.tvProject})
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
		Me.Name = "CL4Proj"
		Me.Text = "CL4 Project"
		Me.ResumeLayout(False)

	End Sub
#End Region
End Class
