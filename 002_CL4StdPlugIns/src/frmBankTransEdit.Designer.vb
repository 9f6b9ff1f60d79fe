Partial Public Class frmBankTransEdit
    Inherits CL4Lib.CLTrkDocForm
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents NumSegStart As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumSegEnd As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tbSection As System.Windows.Forms.TextBox
    Friend WithEvents bnOK As System.Windows.Forms.Button
    Friend WithEvents bnCancel As System.Windows.Forms.Button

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
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmBankTransEdit))
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.NumSegStart = New System.Windows.Forms.NumericUpDown
        Me.NumSegEnd = New System.Windows.Forms.NumericUpDown
        Me.tbSection = New System.Windows.Forms.TextBox
        Me.bnOK = New System.Windows.Forms.Button
        Me.bnCancel = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        CType(Me.NumSegStart, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumSegEnd, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(36, 48)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Start Segment"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(36, 72)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(80, 16)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "End Segment"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(40, 104)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(80, 16)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Section #"
        '
        'NumSegStart
        '
        Me.NumSegStart.Location = New System.Drawing.Point(128, 48)
        Me.NumSegStart.Name = "NumSegStart"
        Me.NumSegStart.Size = New System.Drawing.Size(80, 20)
        Me.NumSegStart.TabIndex = 5
        '
        'NumSegEnd
        '
        Me.NumSegEnd.Location = New System.Drawing.Point(128, 72)
        Me.NumSegEnd.Name = "NumSegEnd"
        Me.NumSegEnd.Size = New System.Drawing.Size(80, 20)
        Me.NumSegEnd.TabIndex = 6
        '
        'tbSection
        '
        Me.tbSection.Location = New System.Drawing.Point(128, 104)
        Me.tbSection.Name = "tbSection"
        Me.tbSection.Size = New System.Drawing.Size(72, 20)
        Me.tbSection.TabIndex = 7
        Me.tbSection.Text = "0"
        '
        'bnOK
        '
        Me.bnOK.Location = New System.Drawing.Point(52, 240)
        Me.bnOK.Name = "bnOK"
        Me.bnOK.Size = New System.Drawing.Size(64, 24)
        Me.bnOK.TabIndex = 9
        Me.bnOK.Text = "&OK"
        '
        'bnCancel
        '
        Me.bnCancel.Location = New System.Drawing.Point(124, 240)
        Me.bnCancel.Name = "bnCancel"
        Me.bnCancel.Size = New System.Drawing.Size(64, 24)
        Me.bnCancel.TabIndex = 10
        Me.bnCancel.Text = "&Cancel"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(32, 144)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(176, 80)
        Me.Label4.TabIndex = 11
        Me.Label4.Text = "Note: Start Segment and End Segment should already be set with the altitueds and " & _
        "banking you want. The transition will effect the segments between start and end" & _
        " segments."
        '
        'frmBankTransEdit
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(240, 286)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label4, Me.bnCancel, Me.bnOK, Me.tbSection, Me.NumSegEnd, Me.NumSegStart, Me.Label3, Me.Label2, Me.Label1})
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmBankTransEdit"
        Me.Text = "Banking Transition Editor"
        CType(Me.NumSegStart, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumSegEnd, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
