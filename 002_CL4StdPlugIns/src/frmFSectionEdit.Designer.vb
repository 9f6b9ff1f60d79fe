Partial Class frmFSectionEdit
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
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents pbSurfaces As System.Windows.Forms.PictureBox
    Friend WithEvents LVF As System.Windows.Forms.ListView
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents tvF As System.Windows.Forms.TreeView
    Friend WithEvents sbHint As System.Windows.Forms.StatusBarPanel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents bnSegDn As System.Windows.Forms.Button
    Friend WithEvents bnSegUp As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents chAft As System.Windows.Forms.ColumnHeader
    Friend WithEvents chPrev As System.Windows.Forms.ColumnHeader
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    Friend WithEvents chValue As System.Windows.Forms.ColumnHeader
    Friend WithEvents chProp As System.Windows.Forms.ColumnHeader
    Friend WithEvents Panel1 As System.Windows.Forms.Panel

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu
        Me.StatusBar1 = New System.Windows.Forms.StatusBar
        Me.sbHint = New System.Windows.Forms.StatusBarPanel
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.LVF = New System.Windows.Forms.ListView
        Me.chProp = New System.Windows.Forms.ColumnHeader
        Me.chValue = New System.Windows.Forms.ColumnHeader
        Me.chPrev = New System.Windows.Forms.ColumnHeader
        Me.chAft = New System.Windows.Forms.ColumnHeader
        Me.tvF = New System.Windows.Forms.TreeView
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.bnSegUp = New System.Windows.Forms.Button
        Me.bnSegDn = New System.Windows.Forms.Button
        Me.pbSurfaces = New System.Windows.Forms.PictureBox
        CType(Me.sbHint, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(32, 32)
        Me.ImageList1.TransparentColor = System.Drawing.Color.White
        '
        'StatusBar1
        '
        Me.StatusBar1.Location = New System.Drawing.Point(0, 724)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.sbHint})
        Me.StatusBar1.ShowPanels = True
        Me.StatusBar1.Size = New System.Drawing.Size(952, 22)
        Me.StatusBar1.TabIndex = 11
        '
        'sbHint
        '
        Me.sbHint.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.sbHint.ToolTipText = "Hint"
        Me.sbHint.Width = 936
        '
        'Panel1
        '
        Me.Panel1.Controls.AddRange(New System.Windows.Forms.Control() {Me.LVF, Me.tvF})
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(904, 208)
        Me.Panel1.TabIndex = 36
        '
        'LVF
        '
        Me.LVF.CausesValidation = False
        Me.LVF.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chProp, Me.chValue, Me.chPrev, Me.chAft})
        Me.LVF.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LVF.FullRowSelect = True
        Me.LVF.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.LVF.Location = New System.Drawing.Point(200, 0)
        Me.LVF.Name = "LVF"
        Me.LVF.Size = New System.Drawing.Size(704, 208)
        Me.LVF.TabIndex = 37
        Me.LVF.View = System.Windows.Forms.View.Details
        '
        'chProp
        '
        Me.chProp.Text = "Property"
        Me.chProp.Width = 125
        '
        'chValue
        '
        Me.chValue.Text = "Value"
        Me.chValue.Width = 200
        '
        'chPrev
        '
        Me.chPrev.Text = "Prev Seg"
        Me.chPrev.Width = 125
        '
        'chAft
        '
        Me.chAft.Text = "Aft Seg"
        Me.chAft.Width = 125
        '
        'tvF
        '
        Me.tvF.CausesValidation = False
        Me.tvF.ContextMenu = Me.ContextMenu1
        Me.tvF.Dock = System.Windows.Forms.DockStyle.Left
        Me.tvF.HideSelection = False
        Me.tvF.Name = "tvF"
        Me.tvF.Size = New System.Drawing.Size(200, 208)
        Me.tvF.TabIndex = 36
        '
        'Panel2
        '
        Me.Panel2.Controls.AddRange(New System.Windows.Forms.Control() {Me.bnSegDn, Me.bnSegUp})
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel2.Location = New System.Drawing.Point(904, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(48, 724)
        Me.Panel2.TabIndex = 37
        '
        'bnSegUp
        '
        Me.bnSegUp.Location = New System.Drawing.Point(4, 8)
        Me.bnSegUp.Name = "bnSegUp"
        Me.bnSegUp.Size = New System.Drawing.Size(40, 32)
        Me.bnSegUp.TabIndex = 0
        Me.bnSegUp.Text = "Nxt"
        Me.ToolTip1.SetToolTip(Me.bnSegUp, "Next Segment")
        '
        'bnSegDn
        '
        Me.bnSegDn.Location = New System.Drawing.Point(4, 48)
        Me.bnSegDn.Name = "bnSegDn"
        Me.bnSegDn.Size = New System.Drawing.Size(40, 32)
        Me.bnSegDn.TabIndex = 1
        Me.bnSegDn.Text = "Prv"
        Me.ToolTip1.SetToolTip(Me.bnSegDn, "Previous Segment")
        '
        'pbSurfaces
        '
        Me.pbSurfaces.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pbSurfaces.Location = New System.Drawing.Point(0, 208)
        Me.pbSurfaces.Name = "pbSurfaces"
        Me.pbSurfaces.Size = New System.Drawing.Size(904, 516)
        Me.pbSurfaces.TabIndex = 11
        Me.pbSurfaces.TabStop = False
        '
        'frmFSectionEdit
        '
        Me.ClientSize = New System.Drawing.Size(952, 746)
        Me.ControlBox = False
        Me.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.pbSurfaces, Me.Panel1, Me.Panel2, Me.StatusBar1})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.MinimizeBox = False
        Me.Name = "frmFSectionEdit"
        Me.Text = "FSection Edit"
        CType(Me.sbHint, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
