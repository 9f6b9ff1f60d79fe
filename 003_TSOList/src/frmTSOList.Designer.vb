Partial Class frmTSOList
    Inherits CL4Lib.CLTrkDocForm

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
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmTSOList))
        Me.lbTSOs = New System.Windows.Forms.ListBox()
        Me.btnOkay = New System.Windows.Forms.Button()
        Me.lbMIPs = New System.Windows.Forms.ListBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btnShow = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lbTSOs
        '
        Me.lbTSOs.Location = New System.Drawing.Point(8, 40)
        Me.lbTSOs.Name = "lbTSOs"
        Me.lbTSOs.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lbTSOs.Size = New System.Drawing.Size(272, 277)
        Me.lbTSOs.TabIndex = 0
        '
        'btnOkay
        '
        Me.btnOkay.Location = New System.Drawing.Point(648, 40)
        Me.btnOkay.Name = "btnOkay"
        Me.btnOkay.TabIndex = 1
        Me.btnOkay.Text = "&Ok"
        '
        'lbMIPs
        '
        Me.lbMIPs.HorizontalScrollbar = True
        Me.lbMIPs.Location = New System.Drawing.Point(392, 40)
        Me.lbMIPs.Name = "lbMIPs"
        Me.lbMIPs.Size = New System.Drawing.Size(240, 277)
        Me.lbMIPs.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 16)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "TSOs (3dos)"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(400, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 16)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "MIPS"
        '
        'btnShow
        '
        Me.btnShow.Location = New System.Drawing.Point(296, 40)
        Me.btnShow.Name = "btnShow"
        Me.btnShow.Size = New System.Drawing.Size(72, 24)
        Me.btnShow.TabIndex = 5
        Me.btnShow.Text = "Show ->"
        '
        'frmTSOList
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(760, 358)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.btnShow, Me.Label2, Me.Label1, Me.lbMIPs, Me.btnOkay, Me.lbTSOs})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmTSOList"
        Me.Text = "TSO"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btnOkay As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnShow As System.Windows.Forms.Button
    Friend WithEvents lbTSOs As System.Windows.Forms.ListBox
    Friend WithEvents lbMIPs As System.Windows.Forms.ListBox
End Class
