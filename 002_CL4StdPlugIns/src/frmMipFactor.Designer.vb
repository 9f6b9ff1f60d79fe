Option Explicit On 
Option Strict On
Partial Class frmMipFactor
    Inherits System.Windows.Forms.Form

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
    Friend WithEvents bnOK As System.Windows.Forms.Button
    Friend WithEvents tbValue As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents bnCancel As System.Windows.Forms.Button
    Friend WithEvents tbMipOffset As System.Windows.Forms.TextBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmMipFactor))
        Me.Label3 = New System.Windows.Forms.Label()
        Me.tbValue = New System.Windows.Forms.TextBox()
        Me.bnOK = New System.Windows.Forms.Button()
        Me.bnCancel = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.tbMipOffset = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(24, 40)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(80, 16)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Mip Factor"
        '
        'tbValue
        '
        Me.tbValue.Location = New System.Drawing.Point(112, 40)
        Me.tbValue.Name = "tbValue"
        Me.tbValue.Size = New System.Drawing.Size(72, 20)
        Me.tbValue.TabIndex = 7
        Me.tbValue.Text = "0"
        '
        'bnOK
        '
        Me.bnOK.Location = New System.Drawing.Point(56, 248)
        Me.bnOK.Name = "bnOK"
        Me.bnOK.Size = New System.Drawing.Size(64, 24)
        Me.bnOK.TabIndex = 9
        Me.bnOK.Text = "&OK"
        '
        'bnCancel
        '
        Me.bnCancel.Location = New System.Drawing.Point(128, 248)
        Me.bnCancel.Name = "bnCancel"
        Me.bnCancel.Size = New System.Drawing.Size(64, 24)
        Me.bnCancel.TabIndex = 10
        Me.bnCancel.Text = "&Cancel"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 80)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(208, 48)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "Mip Factor is in meters.  i.e. 15 means the texture starts repeating every 15 met" & _
            "ers."
        '
        'tbMipOffset
        '
        Me.tbMipOffset.Location = New System.Drawing.Point(112, 152)
        Me.tbMipOffset.Name = "tbMipOffset"
        Me.tbMipOffset.Size = New System.Drawing.Size(72, 20)
        Me.tbMipOffset.TabIndex = 12
        Me.tbMipOffset.Text = "0"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(24, 152)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 16)
        Me.Label2.TabIndex = 13
        Me.Label2.Text = "Mip Offset"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(24, 184)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(208, 48)
        Me.Label4.TabIndex = 14
        Me.Label4.Text = "Mip Offset is the inital offset in the mip that you want the texture to start. Th" & _
            "is has to be between 0 and .9999999999"
        '
        'frmMipFactor
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(256, 310)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label4, Me.Label2, Me.tbMipOffset, Me.Label1, Me.bnCancel, Me.bnOK, Me.tbValue, Me.Label3})
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMipFactor"
        Me.Text = "Mip Factor"
        Me.ResumeLayout(False)

    End Sub

End Class
