Partial Class TrackForm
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

    '  NOTE: The following procedure is required by the Windows Form Designer
    '  It can be modified using the Windows Form Designer.  
    '  Do not modify it using the code editor.
    Friend WithEvents cmTrackForm As System.Windows.Forms.ContextMenu
    Friend WithEvents SBTSDs As System.Windows.Forms.StatusBarPanel
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.StatusBar1 = New System.Windows.Forms.StatusBar()
        Me.SBSegments = New System.Windows.Forms.StatusBarPanel()
        Me.sbTrackLen = New System.Windows.Forms.StatusBarPanel()
        Me.SBMiles = New System.Windows.Forms.StatusBarPanel()
        Me.SBTSOs = New System.Windows.Forms.StatusBarPanel()
        Me.SBTSDs = New System.Windows.Forms.StatusBarPanel()
        Me.cmTrackForm = New System.Windows.Forms.ContextMenu()
        CType(Me.SBSegments, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sbTrackLen, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SBMiles, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SBTSOs, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SBTSDs, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'StatusBar1
        '
        Me.StatusBar1.Location = New System.Drawing.Point(0, 360)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.SBSegments, Me.sbTrackLen, Me.SBMiles, Me.SBTSOs, Me.SBTSDs})
        Me.StatusBar1.ShowPanels = True
        Me.StatusBar1.Size = New System.Drawing.Size(696, 16)
        Me.StatusBar1.TabIndex = 51
        Me.StatusBar1.Text = "StatusBar1"
        '
        'SBSegments
        '
        Me.SBSegments.Text = "Segments"
        Me.SBSegments.ToolTipText = "Number of Segments"
        Me.SBSegments.Width = 125
        '
        'sbTrackLen
        '
        Me.sbTrackLen.Text = "Track Len"
        Me.sbTrackLen.ToolTipText = "Track Length"
        Me.sbTrackLen.Width = 150
        '
        'SBMiles
        '
        Me.SBMiles.Text = "Miles"
        Me.SBMiles.ToolTipText = "Track Length in Miles"
        Me.SBMiles.Width = 150
        '
        'SBTSOs
        '
        Me.SBTSOs.Text = "TSOs"
        Me.SBTSOs.Width = 150
        '
        'SBTSDs
        '
        Me.SBTSDs.Text = "TSD's"
        '
        'cmTrackForm
        '
        '
        'TrackForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(696, 376)
        Me.ControlBox = False
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.StatusBar1})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "TrackForm"
        Me.Text = "TrackForm"
        CType(Me.SBSegments, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sbTrackLen, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SBMiles, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SBTSOs, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SBTSDs, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    Friend WithEvents SBSegments As System.Windows.Forms.StatusBarPanel
    Friend WithEvents sbTrackLen As System.Windows.Forms.StatusBarPanel
    Friend WithEvents SBMiles As System.Windows.Forms.StatusBarPanel
    Friend WithEvents SBTSOs As System.Windows.Forms.StatusBarPanel
End Class
