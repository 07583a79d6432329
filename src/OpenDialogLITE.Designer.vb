<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OpenDialogLITE
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(OpenDialogLITE))
        Me.btn_Cancel = New System.Windows.Forms.Button()
        Me.btn_Help = New System.Windows.Forms.Button()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.btn_Load = New System.Windows.Forms.Button()
        Me.lblDrawing = New System.Windows.Forms.Label()
        Me.btn_SaveOpen = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.XREFBar2 = New System.Windows.Forms.ToolStrip()
        Me.XR2Sort = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.XR2SelAll = New System.Windows.Forms.ToolStripButton()
        Me.XR2SelNon = New System.Windows.Forms.ToolStripButton()
        Me.XR2Inv = New System.Windows.Forms.ToolStripButton()
        Me.XrefListLoaded = New System.Windows.Forms.CheckedListBox()
        Me.gbx = New System.Windows.Forms.GroupBox()
        Me.XREFBar1 = New System.Windows.Forms.ToolStrip()
        Me.XR1Srt = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.XR1SelAll = New System.Windows.Forms.ToolStripButton()
        Me.XR1SelNon = New System.Windows.Forms.ToolStripButton()
        Me.XR1Inv = New System.Windows.Forms.ToolStripButton()
        Me.XrefListUnloaded = New System.Windows.Forms.CheckedListBox()
        Me.btnOpenNoSave = New System.Windows.Forms.Button()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.ErrorList = New System.Windows.Forms.ListBox()
        Me.chbxTrack = New System.Windows.Forms.CheckBox()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.XREFBar2.SuspendLayout()
        Me.gbx.SuspendLayout()
        Me.XREFBar1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'btn_Cancel
        '
        Me.btn_Cancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btn_Cancel.Location = New System.Drawing.Point(508, 369)
        Me.btn_Cancel.Name = "btn_Cancel"
        Me.btn_Cancel.Size = New System.Drawing.Size(49, 23)
        Me.btn_Cancel.TabIndex = 1
        Me.btn_Cancel.Text = "Cancel"
        '
        'btn_Help
        '
        Me.btn_Help.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_Help.Location = New System.Drawing.Point(562, 369)
        Me.btn_Help.Name = "btn_Help"
        Me.btn_Help.Size = New System.Drawing.Size(61, 23)
        Me.btn_Help.TabIndex = 2
        Me.btn_Help.Text = "Help"
        Me.btn_Help.UseVisualStyleBackColor = True
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'btn_Load
        '
        Me.btn_Load.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_Load.Location = New System.Drawing.Point(12, 12)
        Me.btn_Load.Name = "btn_Load"
        Me.btn_Load.Size = New System.Drawing.Size(606, 23)
        Me.btn_Load.TabIndex = 1
        Me.btn_Load.Text = "Select Drawing File to Open..."
        Me.btn_Load.UseVisualStyleBackColor = True
        '
        'lblDrawing
        '
        Me.lblDrawing.AutoSize = True
        Me.lblDrawing.Location = New System.Drawing.Point(15, 38)
        Me.lblDrawing.Name = "lblDrawing"
        Me.lblDrawing.Size = New System.Drawing.Size(168, 13)
        Me.lblDrawing.TabIndex = 3
        Me.lblDrawing.Text = "Current Selected Drawing: NONE "
        '
        'btn_SaveOpen
        '
        Me.btn_SaveOpen.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_SaveOpen.Location = New System.Drawing.Point(411, 369)
        Me.btn_SaveOpen.Name = "btn_SaveOpen"
        Me.btn_SaveOpen.Size = New System.Drawing.Size(94, 23)
        Me.btn_SaveOpen.TabIndex = 0
        Me.btn_SaveOpen.Text = "Save and Open"
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.Location = New System.Drawing.Point(313, 369)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(94, 23)
        Me.btnSave.TabIndex = 6
        Me.btnSave.Text = "Save Only"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.GroupBox1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.gbx, 0, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(3, 3)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 75.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 198.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(600, 198)
        Me.TableLayoutPanel1.TabIndex = 7
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.XREFBar2)
        Me.GroupBox1.Controls.Add(Me.XrefListLoaded)
        Me.GroupBox1.Location = New System.Drawing.Point(303, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.GroupBox1.Size = New System.Drawing.Size(294, 192)
        Me.GroupBox1.TabIndex = 6
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Currently Loaded References  -  Check to Unload"
        '
        'XREFBar2
        '
        Me.XREFBar2.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.XREFBar2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.XR2Sort, Me.ToolStripSeparator2, Me.XR2SelAll, Me.XR2SelNon, Me.XR2Inv})
        Me.XREFBar2.Location = New System.Drawing.Point(3, 16)
        Me.XREFBar2.Name = "XREFBar2"
        Me.XREFBar2.Padding = New System.Windows.Forms.Padding(0)
        Me.XREFBar2.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.XREFBar2.Size = New System.Drawing.Size(288, 25)
        Me.XREFBar2.TabIndex = 38
        '
        'XR2Sort
        '
        Me.XR2Sort.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.XR2Sort.Image = CType(resources.GetObject("XR2Sort.Image"), System.Drawing.Image)
        Me.XR2Sort.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.XR2Sort.ImageTransparentColor = System.Drawing.Color.White
        Me.XR2Sort.Name = "XR2Sort"
        Me.XR2Sort.Size = New System.Drawing.Size(23, 22)
        Me.XR2Sort.Text = "Sort Ascending"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'XR2SelAll
        '
        Me.XR2SelAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.XR2SelAll.Image = CType(resources.GetObject("XR2SelAll.Image"), System.Drawing.Image)
        Me.XR2SelAll.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.XR2SelAll.ImageTransparentColor = System.Drawing.Color.White
        Me.XR2SelAll.Name = "XR2SelAll"
        Me.XR2SelAll.Size = New System.Drawing.Size(23, 22)
        Me.XR2SelAll.Text = "Check All"
        '
        'XR2SelNon
        '
        Me.XR2SelNon.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.XR2SelNon.Image = CType(resources.GetObject("XR2SelNon.Image"), System.Drawing.Image)
        Me.XR2SelNon.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.XR2SelNon.ImageTransparentColor = System.Drawing.Color.White
        Me.XR2SelNon.Name = "XR2SelNon"
        Me.XR2SelNon.Size = New System.Drawing.Size(23, 22)
        Me.XR2SelNon.Text = "Clear All"
        '
        'XR2Inv
        '
        Me.XR2Inv.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.XR2Inv.Image = CType(resources.GetObject("XR2Inv.Image"), System.Drawing.Image)
        Me.XR2Inv.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.XR2Inv.ImageTransparentColor = System.Drawing.Color.White
        Me.XR2Inv.Name = "XR2Inv"
        Me.XR2Inv.Size = New System.Drawing.Size(23, 22)
        Me.XR2Inv.Text = "Invert All Toggles"
        '
        'XrefListLoaded
        '
        Me.XrefListLoaded.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.XrefListLoaded.CheckOnClick = True
        Me.XrefListLoaded.FormattingEnabled = True
        Me.XrefListLoaded.HorizontalScrollbar = True
        Me.XrefListLoaded.Location = New System.Drawing.Point(6, 47)
        Me.XrefListLoaded.Name = "XrefListLoaded"
        Me.XrefListLoaded.Size = New System.Drawing.Size(282, 139)
        Me.XrefListLoaded.TabIndex = 0
        '
        'gbx
        '
        Me.gbx.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbx.Controls.Add(Me.XREFBar1)
        Me.gbx.Controls.Add(Me.XrefListUnloaded)
        Me.gbx.Location = New System.Drawing.Point(3, 3)
        Me.gbx.Name = "gbx"
        Me.gbx.Padding = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.gbx.Size = New System.Drawing.Size(294, 192)
        Me.gbx.TabIndex = 3
        Me.gbx.TabStop = False
        Me.gbx.Text = "Currently Unloaded References  -  Check to Load"
        '
        'XREFBar1
        '
        Me.XREFBar1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.XREFBar1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.XR1Srt, Me.ToolStripSeparator1, Me.XR1SelAll, Me.XR1SelNon, Me.XR1Inv})
        Me.XREFBar1.Location = New System.Drawing.Point(3, 16)
        Me.XREFBar1.Name = "XREFBar1"
        Me.XREFBar1.Padding = New System.Windows.Forms.Padding(0)
        Me.XREFBar1.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.XREFBar1.Size = New System.Drawing.Size(288, 25)
        Me.XREFBar1.TabIndex = 38
        '
        'XR1Srt
        '
        Me.XR1Srt.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.XR1Srt.Image = CType(resources.GetObject("XR1Srt.Image"), System.Drawing.Image)
        Me.XR1Srt.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.XR1Srt.ImageTransparentColor = System.Drawing.Color.White
        Me.XR1Srt.Name = "XR1Srt"
        Me.XR1Srt.Size = New System.Drawing.Size(23, 22)
        Me.XR1Srt.Text = "Sort Ascending"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'XR1SelAll
        '
        Me.XR1SelAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.XR1SelAll.Image = CType(resources.GetObject("XR1SelAll.Image"), System.Drawing.Image)
        Me.XR1SelAll.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.XR1SelAll.ImageTransparentColor = System.Drawing.Color.White
        Me.XR1SelAll.Name = "XR1SelAll"
        Me.XR1SelAll.Size = New System.Drawing.Size(23, 22)
        Me.XR1SelAll.Text = "Check All"
        '
        'XR1SelNon
        '
        Me.XR1SelNon.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.XR1SelNon.Image = CType(resources.GetObject("XR1SelNon.Image"), System.Drawing.Image)
        Me.XR1SelNon.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.XR1SelNon.ImageTransparentColor = System.Drawing.Color.White
        Me.XR1SelNon.Name = "XR1SelNon"
        Me.XR1SelNon.Size = New System.Drawing.Size(23, 22)
        Me.XR1SelNon.Text = "Clear All"
        '
        'XR1Inv
        '
        Me.XR1Inv.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.XR1Inv.Image = CType(resources.GetObject("XR1Inv.Image"), System.Drawing.Image)
        Me.XR1Inv.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.XR1Inv.ImageTransparentColor = System.Drawing.Color.White
        Me.XR1Inv.Name = "XR1Inv"
        Me.XR1Inv.Size = New System.Drawing.Size(23, 22)
        Me.XR1Inv.Text = "Invert All Toggles"
        '
        'XrefListUnloaded
        '
        Me.XrefListUnloaded.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.XrefListUnloaded.CheckOnClick = True
        Me.XrefListUnloaded.FormattingEnabled = True
        Me.XrefListUnloaded.HorizontalScrollbar = True
        Me.XrefListUnloaded.Location = New System.Drawing.Point(6, 47)
        Me.XrefListUnloaded.Name = "XrefListUnloaded"
        Me.XrefListUnloaded.Size = New System.Drawing.Size(282, 139)
        Me.XrefListUnloaded.TabIndex = 0
        '
        'btnOpenNoSave
        '
        Me.btnOpenNoSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOpenNoSave.Location = New System.Drawing.Point(169, 369)
        Me.btnOpenNoSave.Name = "btnOpenNoSave"
        Me.btnOpenNoSave.Size = New System.Drawing.Size(138, 23)
        Me.btnOpenNoSave.TabIndex = 8
        Me.btnOpenNoSave.Text = "Open Without Saving"
        Me.btnOpenNoSave.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel2.ColumnCount = 1
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.TableLayoutPanel1, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.GroupBox2, 0, 1)
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(12, 54)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 2
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 66.34304!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.65696!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(606, 309)
        Me.TableLayoutPanel2.TabIndex = 9
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.LinkLabel1)
        Me.GroupBox2.Controls.Add(Me.ErrorList)
        Me.GroupBox2.Location = New System.Drawing.Point(3, 207)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.GroupBox2.Size = New System.Drawing.Size(600, 99)
        Me.GroupBox2.TabIndex = 10
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "References Not Available for Loading/Unloading, Reasoning, and Tracking Informatio" & _
            "n"
        '
        'ErrorList
        '
        Me.ErrorList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ErrorList.FormattingEnabled = True
        Me.ErrorList.HorizontalScrollbar = True
        Me.ErrorList.Location = New System.Drawing.Point(6, 14)
        Me.ErrorList.Name = "ErrorList"
        Me.ErrorList.Size = New System.Drawing.Size(588, 82)
        Me.ErrorList.TabIndex = 11
        '
        'chbxTrack
        '
        Me.chbxTrack.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chbxTrack.AutoSize = True
        Me.chbxTrack.Location = New System.Drawing.Point(15, 373)
        Me.chbxTrack.Name = "chbxTrack"
        Me.chbxTrack.Size = New System.Drawing.Size(149, 17)
        Me.chbxTrack.TabIndex = 10
        Me.chbxTrack.Text = "Track Nested References"
        Me.chbxTrack.UseVisualStyleBackColor = True
        '
        'LinkLabel1
        '
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.Location = New System.Drawing.Point(11, 77)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(181, 13)
        Me.LinkLabel1.TabIndex = 12
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "CLICK HERE FOR FULL VERSION!!"
        Me.LinkLabel1.Visible = False
        '
        'OpenDialogLITE
        '
        Me.AcceptButton = Me.btn_SaveOpen
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btn_Cancel
        Me.ClientSize = New System.Drawing.Size(635, 404)
        Me.Controls.Add(Me.chbxTrack)
        Me.Controls.Add(Me.TableLayoutPanel2)
        Me.Controls.Add(Me.btnOpenNoSave)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btn_SaveOpen)
        Me.Controls.Add(Me.btn_Cancel)
        Me.Controls.Add(Me.btn_Help)
        Me.Controls.Add(Me.lblDrawing)
        Me.Controls.Add(Me.btn_Load)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(651, 442)
        Me.Name = "OpenDialogLITE"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "XREF Load Status Lite Version"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.XREFBar2.ResumeLayout(False)
        Me.XREFBar2.PerformLayout()
        Me.gbx.ResumeLayout(False)
        Me.gbx.PerformLayout()
        Me.XREFBar1.ResumeLayout(False)
        Me.XREFBar1.PerformLayout()
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btn_Cancel As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents btn_Load As System.Windows.Forms.Button
    Friend WithEvents lblDrawing As System.Windows.Forms.Label
    Friend WithEvents btn_Help As System.Windows.Forms.Button
    Friend WithEvents btn_SaveOpen As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents XREFBar2 As System.Windows.Forms.ToolStrip
    Friend WithEvents XR2Sort As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents XR2SelAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents XR2SelNon As System.Windows.Forms.ToolStripButton
    Friend WithEvents XR2Inv As System.Windows.Forms.ToolStripButton
    Friend WithEvents XrefListLoaded As System.Windows.Forms.CheckedListBox
    Friend WithEvents gbx As System.Windows.Forms.GroupBox
    Friend WithEvents XREFBar1 As System.Windows.Forms.ToolStrip
    Friend WithEvents XR1Srt As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents XR1SelAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents XR1SelNon As System.Windows.Forms.ToolStripButton
    Friend WithEvents XR1Inv As System.Windows.Forms.ToolStripButton
    Friend WithEvents XrefListUnloaded As System.Windows.Forms.CheckedListBox
    Friend WithEvents btnOpenNoSave As System.Windows.Forms.Button
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents ErrorList As System.Windows.Forms.ListBox
    Friend WithEvents chbxTrack As System.Windows.Forms.CheckBox
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel

End Class
