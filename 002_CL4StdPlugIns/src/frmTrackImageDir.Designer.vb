Partial Class frmTrackImageDir
    Inherits System.Windows.Forms.Form

    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents tbUndoBuffer As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents tbTrkDir As System.Windows.Forms.TextBox
    Friend WithEvents tbSharedDir As System.Windows.Forms.TextBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tbImageDir As System.Windows.Forms.TextBox

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmTrackImageDir))
        Me.Label1 = New System.Windows.Forms.Label
        Me.tbImageDir = New System.Windows.Forms.TextBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.tbUndoBuffer = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.tbTrkDir = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.tbSharedDir = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(56, 32)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 16)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "Image Dir"
        '
        'tbImageDir
        '
        Me.tbImageDir.Location = New System.Drawing.Point(56, 48)
        Me.tbImageDir.Name = "tbImageDir"
        Me.tbImageDir.Size = New System.Drawing.Size(288, 20)
        Me.tbImageDir.TabIndex = 7
        Me.tbImageDir.Text = ""
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(128, 272)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(48, 24)
        Me.Button1.TabIndex = 10
        Me.Button1.Text = "O&K"
        '
        'Button2
        '
        Me.Button2.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button2.Location = New System.Drawing.Point(184, 272)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(48, 24)
        Me.Button2.TabIndex = 11
        Me.Button2.Text = "&Cancel"
        '
        'tbUndoBuffer
        '
        Me.tbUndoBuffer.Location = New System.Drawing.Point(144, 224)
        Me.tbUndoBuffer.Name = "tbUndoBuffer"
        Me.tbUndoBuffer.Size = New System.Drawing.Size(72, 20)
        Me.tbUndoBuffer.TabIndex = 12
        Me.tbUndoBuffer.Text = ""
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(56, 224)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(88, 16)
        Me.Label2.TabIndex = 13
        Me.Label2.Text = "Undo Buffer"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(56, 88)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(88, 16)
        Me.Label3.TabIndex = 15
        Me.Label3.Text = "Track Dir"
        '
        'tbTrkDir
        '
        Me.tbTrkDir.Location = New System.Drawing.Point(56, 104)
        Me.tbTrkDir.Name = "tbTrkDir"
        Me.tbTrkDir.Size = New System.Drawing.Size(288, 20)
        Me.tbTrkDir.TabIndex = 14
        Me.tbTrkDir.Text = ""
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(56, 144)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(88, 16)
        Me.Label4.TabIndex = 17
        Me.Label4.Text = "Shared Dir"
        '
        'tbSharedDir
        '
        Me.tbSharedDir.Location = New System.Drawing.Point(56, 160)
        Me.tbSharedDir.Name = "tbSharedDir"
        Me.tbSharedDir.Size = New System.Drawing.Size(288, 20)
        Me.tbSharedDir.TabIndex = 16
        Me.tbSharedDir.Text = ""
        '
        'frmTrackImageDir
        '
        Me.AcceptButton = Me.Button1
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.Button2
        Me.ClientSize = New System.Drawing.Size(370, 312)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label4, Me.tbSharedDir, Me.Label3, Me.tbTrkDir, Me.Label2, Me.tbUndoBuffer, Me.Button2, Me.Button1, Me.Label1, Me.tbImageDir})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmTrackImageDir"
        Me.Text = "Other Options"
        Me.ResumeLayout(False)

    End Sub

End Class
