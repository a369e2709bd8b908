<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctrlVideo
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    Public ToolTip1 As System.Windows.Forms.ToolTip
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctrlVideo))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolStripContainer1 = New System.Windows.Forms.ToolStripContainer()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.pbVideo = New System.Windows.Forms.PictureBox()
        Me.lstStatus = New System.Windows.Forms.ListBox()
        Me.toolBar1 = New System.Windows.Forms.ToolStrip()
        Me.tbPushPin = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.tbGrab = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.tbSaveImage = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnLEDOnOff = New System.Windows.Forms.ToolStripButton()
        Me.tbLEDless = New System.Windows.Forms.ToolStripButton()
        Me.txtLED = New System.Windows.Forms.ToolStripTextBox()
        Me.tbLEDMore = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmdZoomOut = New System.Windows.Forms.ToolStripButton()
        Me.cmdZoomIn = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuTracking = New System.Windows.Forms.ToolStripDropDownButton()
        Me.cmbTrack = New System.Windows.Forms.ToolStripComboBox()
        Me.ClearAnnotaionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmdShowOCRFont = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.chkShowRegion = New System.Windows.Forms.ToolStripMenuItem()
        Me.chkShowTarg = New System.Windows.Forms.ToolStripMenuItem()
        Me.chkShowResPos = New System.Windows.Forms.ToolStripMenuItem()
        Me.CenterTargetToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripContainer1.ContentPanel.SuspendLayout()
        Me.ToolStripContainer1.TopToolStripPanel.SuspendLayout()
        Me.ToolStripContainer1.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.pbVideo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.toolBar1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStripContainer1
        '
        '
        'ToolStripContainer1.ContentPanel
        '
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.SplitContainer1)
        Me.ToolStripContainer1.ContentPanel.Size = New System.Drawing.Size(644, 459)
        Me.ToolStripContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolStripContainer1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStripContainer1.Name = "ToolStripContainer1"
        Me.ToolStripContainer1.Size = New System.Drawing.Size(644, 484)
        Me.ToolStripContainer1.TabIndex = 18
        Me.ToolStripContainer1.Text = "ToolStripContainer1"
        '
        'ToolStripContainer1.TopToolStripPanel
        '
        Me.ToolStripContainer1.TopToolStripPanel.Controls.Add(Me.toolBar1)
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.AutoScroll = True
        Me.SplitContainer1.Panel1.Controls.Add(Me.pbVideo)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.lstStatus)
        Me.SplitContainer1.Size = New System.Drawing.Size(644, 459)
        Me.SplitContainer1.SplitterDistance = 412
        Me.SplitContainer1.TabIndex = 1
        '
        'pbVideo
        '
        Me.pbVideo.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.pbVideo.Location = New System.Drawing.Point(3, 3)
        Me.pbVideo.Name = "pbVideo"
        Me.pbVideo.Size = New System.Drawing.Size(437, 276)
        Me.pbVideo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbVideo.TabIndex = 0
        Me.pbVideo.TabStop = False
        '
        'lstStatus
        '
        Me.lstStatus.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstStatus.FormattingEnabled = True
        Me.lstStatus.Location = New System.Drawing.Point(0, 0)
        Me.lstStatus.Name = "lstStatus"
        Me.lstStatus.Size = New System.Drawing.Size(644, 43)
        Me.lstStatus.TabIndex = 0
        '
        'toolBar1
        '
        Me.toolBar1.Dock = System.Windows.Forms.DockStyle.None
        Me.toolBar1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbPushPin, Me.ToolStripSeparator6, Me.tbGrab, Me.ToolStripSeparator7, Me.tbSaveImage, Me.ToolStripSeparator2, Me.btnLEDOnOff, Me.tbLEDless, Me.txtLED, Me.tbLEDMore, Me.ToolStripSeparator5, Me.cmdZoomOut, Me.cmdZoomIn, Me.ToolStripSeparator3, Me.mnuTracking, Me.ToolStripSeparator4})
        Me.toolBar1.Location = New System.Drawing.Point(3, 0)
        Me.toolBar1.Name = "toolBar1"
        Me.toolBar1.Size = New System.Drawing.Size(397, 25)
        Me.toolBar1.TabIndex = 16
        Me.toolBar1.Text = "ToolStrip1"
        '
        'tbPushPin
        '
        Me.tbPushPin.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbPushPin.Image = My.Resources.pin_icon
        Me.tbPushPin.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbPushPin.Name = "tbPushPin"
        Me.tbPushPin.Size = New System.Drawing.Size(23, 22)
        Me.tbPushPin.Text = "Pin On Top"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(6, 25)
        '
        'tbGrab
        '
        Me.tbGrab.CheckOnClick = True
        Me.tbGrab.Image = My.Resources.CamOFF
        Me.tbGrab.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbGrab.Name = "tbGrab"
        Me.tbGrab.Size = New System.Drawing.Size(52, 22)
        Me.tbGrab.Text = "Grab"
        Me.tbGrab.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(6, 25)
        '
        'tbSaveImage
        '
        Me.tbSaveImage.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbSaveImage.Image = My.Resources.Actions_document_save_icon
        Me.tbSaveImage.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbSaveImage.Name = "tbSaveImage"
        Me.tbSaveImage.Size = New System.Drawing.Size(23, 22)
        Me.tbSaveImage.Text = "Save Image"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'btnLEDOnOff
        '
        Me.btnLEDOnOff.CheckOnClick = True
        Me.btnLEDOnOff.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnLEDOnOff.Image = CType(resources.GetObject("btnLEDOnOff.Image"), System.Drawing.Image)
        Me.btnLEDOnOff.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnLEDOnOff.Name = "btnLEDOnOff"
        Me.btnLEDOnOff.Size = New System.Drawing.Size(77, 22)
        Me.btnLEDOnOff.Text = "Turn LED On"
        '
        'tbLEDless
        '
        Me.tbLEDless.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbLEDless.Image = My.Resources.bulboff1
        Me.tbLEDless.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbLEDless.Name = "tbLEDless"
        Me.tbLEDless.Size = New System.Drawing.Size(23, 22)
        Me.tbLEDless.Text = "LED -"
        '
        'txtLED
        '
        Me.txtLED.Name = "txtLED"
        Me.txtLED.Size = New System.Drawing.Size(25, 25)
        Me.txtLED.Text = "10"
        '
        'tbLEDMore
        '
        Me.tbLEDMore.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbLEDMore.Image = My.Resources.bulbon
        Me.tbLEDMore.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbLEDMore.Name = "tbLEDMore"
        Me.tbLEDMore.Size = New System.Drawing.Size(23, 22)
        Me.tbLEDMore.Text = "LED +"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 25)
        '
        'cmdZoomOut
        '
        Me.cmdZoomOut.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.cmdZoomOut.Image = My.Resources.Zoom_Out_icon
        Me.cmdZoomOut.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdZoomOut.Name = "cmdZoomOut"
        Me.cmdZoomOut.Size = New System.Drawing.Size(23, 22)
        Me.cmdZoomOut.Text = "Zoom Out"
        '
        'cmdZoomIn
        '
        Me.cmdZoomIn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.cmdZoomIn.Image = My.Resources.Zoom_In_icon
        Me.cmdZoomIn.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdZoomIn.Name = "cmdZoomIn"
        Me.cmdZoomIn.Size = New System.Drawing.Size(23, 22)
        Me.cmdZoomIn.Text = "Zoom In"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'mnuTracking
        '
        Me.mnuTracking.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmbTrack, Me.ClearAnnotaionsToolStripMenuItem, Me.cmdShowOCRFont, Me.ToolStripSeparator1, Me.chkShowRegion, Me.chkShowTarg, Me.chkShowResPos, Me.CenterTargetToolStripMenuItem})
        Me.mnuTracking.Image = My.Resources.layer_resize_icon
        Me.mnuTracking.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuTracking.Name = "mnuTracking"
        Me.mnuTracking.Size = New System.Drawing.Size(55, 22)
        Me.mnuTracking.Text = "ROI"
        '
        'cmbTrack
        '
        Me.cmbTrack.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTrack.Items.AddRange(New Object() {"ROI", "Pan", "Target", "Target 1 Size", "Target 2 Size"})
        Me.cmbTrack.Name = "cmbTrack"
        Me.cmbTrack.Size = New System.Drawing.Size(121, 23)
        '
        'ClearAnnotaionsToolStripMenuItem
        '
        Me.ClearAnnotaionsToolStripMenuItem.Name = "ClearAnnotaionsToolStripMenuItem"
        Me.ClearAnnotaionsToolStripMenuItem.Size = New System.Drawing.Size(181, 22)
        Me.ClearAnnotaionsToolStripMenuItem.Text = "Clear Annotations"
        '
        'cmdShowOCRFont
        '
        Me.cmdShowOCRFont.Name = "cmdShowOCRFont"
        Me.cmdShowOCRFont.Size = New System.Drawing.Size(181, 22)
        Me.cmdShowOCRFont.Text = "Show OCR Font"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(178, 6)
        '
        'chkShowRegion
        '
        Me.chkShowRegion.CheckOnClick = True
        Me.chkShowRegion.Name = "chkShowRegion"
        Me.chkShowRegion.Size = New System.Drawing.Size(181, 22)
        Me.chkShowRegion.Text = "Show ROI"
        '
        'chkShowTarg
        '
        Me.chkShowTarg.CheckOnClick = True
        Me.chkShowTarg.Name = "chkShowTarg"
        Me.chkShowTarg.Size = New System.Drawing.Size(181, 22)
        Me.chkShowTarg.Text = "Show Targets"
        '
        'chkShowResPos
        '
        Me.chkShowResPos.Name = "chkShowResPos"
        Me.chkShowResPos.Size = New System.Drawing.Size(181, 22)
        Me.chkShowResPos.Text = "Show Result Pos"
        '
        'CenterTargetToolStripMenuItem
        '
        Me.CenterTargetToolStripMenuItem.Name = "CenterTargetToolStripMenuItem"
        Me.CenterTargetToolStripMenuItem.Size = New System.Drawing.Size(181, 22)
        Me.CenterTargetToolStripMenuItem.Text = "Crosshair to Center"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 25)
        '
        'ctrlVideo
        '
        Me.Controls.Add(Me.ToolStripContainer1)
        Me.Name = "ctrlVideo"
        Me.Size = New System.Drawing.Size(644, 484)
        Me.ToolStripContainer1.ContentPanel.ResumeLayout(False)
        Me.ToolStripContainer1.TopToolStripPanel.ResumeLayout(False)
        Me.ToolStripContainer1.TopToolStripPanel.PerformLayout()
        Me.ToolStripContainer1.ResumeLayout(False)
        Me.ToolStripContainer1.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.pbVideo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.toolBar1.ResumeLayout(False)
        Me.toolBar1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ToolStripContainer1 As System.Windows.Forms.ToolStripContainer
    Friend WithEvents toolBar1 As System.Windows.Forms.ToolStrip
    Friend WithEvents tbPushPin As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tbGrab As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbSaveImage As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tbLEDless As System.Windows.Forms.ToolStripButton
    Friend WithEvents txtLED As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents tbLEDMore As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmdZoomOut As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdZoomIn As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuTracking As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents chkShowRegion As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents lstStatus As System.Windows.Forms.ListBox
    Friend WithEvents ClearAnnotaionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmbTrack As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents chkShowTarg As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents chkShowResPos As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmdShowOCRFont As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CenterTargetToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnLEDOnOff As System.Windows.Forms.ToolStripButton
    Friend WithEvents pbVideo As System.Windows.Forms.PictureBox

End Class
