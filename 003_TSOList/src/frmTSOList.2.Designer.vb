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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.lbTSOs = New System.Windows.Forms.ListBox
        Me.btnOkay = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lbTSOs
        '
        Me.lbTSOs.Location = New System.Drawing.Point(16, 24)
        Me.lbTSOs.Name = "lbTSOs"
        Me.lbTSOs.Size = New System.Drawing.Size(328, 277)
        Me.lbTSOs.TabIndex = 0
        '
        'btnOkay
        '
        Me.btnOkay.Location = New System.Drawing.Point(352, 24)
        Me.btnOkay.Name = "btnOkay"
        Me.btnOkay.TabIndex = 1
        Me.btnOkay.Text = "&Ok"
        '
        'frmTSOList
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(440, 334)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.btnOkay, Me.lbTSOs})
        Me.Name = "frmTSOList"
        Me.Text = "TSO"
        Me.ResumeLayout(False)

    End Sub

End Class
