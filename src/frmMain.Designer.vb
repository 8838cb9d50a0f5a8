Partial Class frmMain
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.StatusStrip = New System.Windows.Forms.StatusStrip
        Me.lblStatus = New System.Windows.Forms.ToolStripStatusLabel
        Me.ProgBar = New System.Windows.Forms.ToolStripProgressBar
        Me.MenuStrip = New System.Windows.Forms.MenuStrip
        Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuOpen = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSeperator1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuSave = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuPrint = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuPreview = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuEdit = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAddFile = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRemoveFile = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuLogOptions = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTools = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTestParse = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuParse = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHowTo = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAbout = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripContainer = New System.Windows.Forms.ToolStripContainer
        Me.SplitContainer = New System.Windows.Forms.SplitContainer
        Me.lstXMLFiles = New System.Windows.Forms.ListBox
        Me.txtPreview = New System.Windows.Forms.TextBox
        Me.tlsMain = New System.Windows.Forms.ToolStrip
        Me.btnOpen = New System.Windows.Forms.ToolStripButton
        Me.btnAddFile = New System.Windows.Forms.ToolStripButton
        Me.btnRemoveFile = New System.Windows.Forms.ToolStripButton
        Me.btnSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.btnSaveLog = New System.Windows.Forms.ToolStripButton
        Me.btnPrintLog = New System.Windows.Forms.ToolStripButton
        Me.btnSeperator2 = New System.Windows.Forms.ToolStripSeparator
        Me.btnTestParse = New System.Windows.Forms.ToolStripButton
        Me.btnParse = New System.Windows.Forms.ToolStripButton
        Me.btnSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.btnResetDatabase = New System.Windows.Forms.ToolStripButton
        Me.dlgOpenFile = New System.Windows.Forms.OpenFileDialog
        Me.dlgOpenDir = New System.Windows.Forms.FolderBrowserDialog
        Me.dlgPrint = New System.Windows.Forms.PrintDialog
        Me.dlgPrintPreview = New System.Windows.Forms.PrintPreviewDialog
        Me.dlgSaveFile = New System.Windows.Forms.SaveFileDialog
        Me.printDoc = New System.Drawing.Printing.PrintDocument
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.StatusStrip.SuspendLayout()
        Me.MenuStrip.SuspendLayout()
        Me.ToolStripContainer.BottomToolStripPanel.SuspendLayout()
        Me.ToolStripContainer.ContentPanel.SuspendLayout()
        Me.ToolStripContainer.TopToolStripPanel.SuspendLayout()
        Me.ToolStripContainer.SuspendLayout()
        Me.SplitContainer.Panel1.SuspendLayout()
        Me.SplitContainer.Panel2.SuspendLayout()
        Me.SplitContainer.SuspendLayout()
        Me.tlsMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'StatusStrip
        '
        Me.StatusStrip.Dock = System.Windows.Forms.DockStyle.None
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblStatus, Me.ProgBar})
        Me.StatusStrip.Location = New System.Drawing.Point(0, 0)
        Me.StatusStrip.Name = "StatusStrip"
        Me.StatusStrip.Size = New System.Drawing.Size(772, 22)
        Me.StatusStrip.TabIndex = 0
        Me.StatusStrip.Text = "StatusStrip1"
        '
        'lblStatus
        '
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(0, 17)
        '
        'ProgBar
        '
        Me.ProgBar.Name = "ProgBar"
        Me.ProgBar.Size = New System.Drawing.Size(100, 16)
        '
        'MenuStrip
        '
        Me.MenuStrip.Dock = System.Windows.Forms.DockStyle.None
        Me.MenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile, Me.mnuEdit, Me.mnuTools, Me.mnuHelp})
        Me.MenuStrip.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip.Name = "MenuStrip"
        Me.MenuStrip.Size = New System.Drawing.Size(772, 26)
        Me.MenuStrip.TabIndex = 1
        Me.MenuStrip.Text = "MenuStrip1"
        '
        'mnuFile
        '
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuOpen, Me.mnuSeperator1, Me.mnuSave, Me.mnuSeparator2, Me.mnuPrint, Me.mnuPreview, Me.mnuSeparator3, Me.mnuExit})
        Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.Size = New System.Drawing.Size(40, 22)
        Me.mnuFile.Text = "&File"
        '
        'mnuOpen
        '
        Me.mnuOpen.Image = CType(resources.GetObject("mnuOpen.Image"), System.Drawing.Image)
        Me.mnuOpen.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuOpen.Name = "mnuOpen"
        Me.mnuOpen.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.mnuOpen.Size = New System.Drawing.Size(199, 22)
        Me.mnuOpen.Text = "&Open"
        '
        'mnuSeperator1
        '
        Me.mnuSeperator1.Name = "mnuSeperator1"
        Me.mnuSeperator1.Size = New System.Drawing.Size(196, 6)
        '
        'mnuSave
        '
        Me.mnuSave.Image = CType(resources.GetObject("mnuSave.Image"), System.Drawing.Image)
        Me.mnuSave.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuSave.Name = "mnuSave"
        Me.mnuSave.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.mnuSave.Size = New System.Drawing.Size(199, 22)
        Me.mnuSave.Text = "&Save Log"
        '
        'mnuSeparator2
        '
        Me.mnuSeparator2.Name = "mnuSeparator2"
        Me.mnuSeparator2.Size = New System.Drawing.Size(196, 6)
        '
        'mnuPrint
        '
        Me.mnuPrint.Image = CType(resources.GetObject("mnuPrint.Image"), System.Drawing.Image)
        Me.mnuPrint.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuPrint.Name = "mnuPrint"
        Me.mnuPrint.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.P), System.Windows.Forms.Keys)
        Me.mnuPrint.Size = New System.Drawing.Size(199, 22)
        Me.mnuPrint.Text = "&Print Log"
        '
        'mnuPreview
        '
        Me.mnuPreview.Image = CType(resources.GetObject("mnuPreview.Image"), System.Drawing.Image)
        Me.mnuPreview.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuPreview.Name = "mnuPreview"
        Me.mnuPreview.Size = New System.Drawing.Size(199, 22)
        Me.mnuPreview.Text = "Pre&view Log"
        '
        'mnuSeparator3
        '
        Me.mnuSeparator3.Name = "mnuSeparator3"
        Me.mnuSeparator3.Size = New System.Drawing.Size(196, 6)
        '
        'mnuExit
        '
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Size = New System.Drawing.Size(199, 22)
        Me.mnuExit.Text = "E&xit"
        '
        'mnuEdit
        '
        Me.mnuEdit.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAddFile, Me.mnuRemoveFile, Me.mnuLogOptions})
        Me.mnuEdit.Name = "mnuEdit"
        Me.mnuEdit.Size = New System.Drawing.Size(43, 22)
        Me.mnuEdit.Text = "&Edit"
        '
        'mnuAddFile
        '
        Me.mnuAddFile.Image = CType(resources.GetObject("mnuAddFile.Image"), System.Drawing.Image)
        Me.mnuAddFile.Name = "mnuAddFile"
        Me.mnuAddFile.Size = New System.Drawing.Size(170, 22)
        Me.mnuAddFile.Text = "Add File"
        '
        'mnuRemoveFile
        '
        Me.mnuRemoveFile.Image = CType(resources.GetObject("mnuRemoveFile.Image"), System.Drawing.Image)
        Me.mnuRemoveFile.Name = "mnuRemoveFile"
        Me.mnuRemoveFile.Size = New System.Drawing.Size(170, 22)
        Me.mnuRemoveFile.Text = "Remove File"
        '
        'mnuLogOptions
        '
        Me.mnuLogOptions.Name = "mnuLogOptions"
        Me.mnuLogOptions.Size = New System.Drawing.Size(170, 22)
        Me.mnuLogOptions.Text = "Log &Options"
        '
        'mnuTools
        '
        Me.mnuTools.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuTestParse, Me.mnuParse})
        Me.mnuTools.Name = "mnuTools"
        Me.mnuTools.Size = New System.Drawing.Size(55, 22)
        Me.mnuTools.Text = "&Tools"
        '
        'mnuTestParse
        '
        Me.mnuTestParse.Image = CType(resources.GetObject("mnuTestParse.Image"), System.Drawing.Image)
        Me.mnuTestParse.Name = "mnuTestParse"
        Me.mnuTestParse.Size = New System.Drawing.Size(217, 22)
        Me.mnuTestParse.Text = "Test Parse"
        '
        'mnuParse
        '
        Me.mnuParse.Image = CType(resources.GetObject("mnuParse.Image"), System.Drawing.Image)
        Me.mnuParse.Name = "mnuParse"
        Me.mnuParse.Size = New System.Drawing.Size(217, 22)
        Me.mnuParse.Text = "Parse To Database"
        '
        'mnuHelp
        '
        Me.mnuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuHowTo, Me.mnuAbout})
        Me.mnuHelp.Name = "mnuHelp"
        Me.mnuHelp.Size = New System.Drawing.Size(48, 22)
        Me.mnuHelp.Text = "&Help"
        '
        'mnuHowTo
        '
        Me.mnuHowTo.Name = "mnuHowTo"
        Me.mnuHowTo.ShortcutKeys = System.Windows.Forms.Keys.F1
        Me.mnuHowTo.Size = New System.Drawing.Size(166, 22)
        Me.mnuHowTo.Text = "How To"
        '
        'mnuAbout
        '
        Me.mnuAbout.Name = "mnuAbout"
        Me.mnuAbout.Size = New System.Drawing.Size(166, 22)
        Me.mnuAbout.Text = "&About..."
        '
        'ToolStripContainer
        '
        '
        'ToolStripContainer.BottomToolStripPanel
        '
        Me.ToolStripContainer.BottomToolStripPanel.Controls.Add(Me.StatusStrip)
        '
        'ToolStripContainer.ContentPanel
        '
        Me.ToolStripContainer.ContentPanel.AutoScroll = True
        Me.ToolStripContainer.ContentPanel.Controls.Add(Me.SplitContainer)
        Me.ToolStripContainer.ContentPanel.Margin = New System.Windows.Forms.Padding(4)
        Me.ToolStripContainer.ContentPanel.Size = New System.Drawing.Size(772, 427)
        Me.ToolStripContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolStripContainer.Location = New System.Drawing.Point(0, 0)
        Me.ToolStripContainer.Margin = New System.Windows.Forms.Padding(4)
        Me.ToolStripContainer.Name = "ToolStripContainer"
        Me.ToolStripContainer.Size = New System.Drawing.Size(772, 500)
        Me.ToolStripContainer.TabIndex = 2
        Me.ToolStripContainer.Text = "ToolStripContainer1"
        '
        'ToolStripContainer.TopToolStripPanel
        '
        Me.ToolStripContainer.TopToolStripPanel.Controls.Add(Me.tlsMain)
        Me.ToolStripContainer.TopToolStripPanel.Controls.Add(Me.MenuStrip)
        Me.ToolStripContainer.TopToolStripPanel.MinimumSize = New System.Drawing.Size(0, 51)
        '
        'SplitContainer
        '
        Me.SplitContainer.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SplitContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer.Margin = New System.Windows.Forms.Padding(4)
        Me.SplitContainer.Name = "SplitContainer"
        '
        'SplitContainer.Panel1
        '
        Me.SplitContainer.Panel1.Controls.Add(Me.lstXMLFiles)
        '
        'SplitContainer.Panel2
        '
        Me.SplitContainer.Panel2.Controls.Add(Me.txtPreview)
        Me.SplitContainer.Size = New System.Drawing.Size(772, 427)
        Me.SplitContainer.SplitterDistance = 256
        Me.SplitContainer.SplitterWidth = 5
        Me.SplitContainer.TabIndex = 0
        '
        'lstXMLFiles
        '
        Me.lstXMLFiles.FormattingEnabled = True
        Me.lstXMLFiles.ItemHeight = 16
        Me.lstXMLFiles.Location = New System.Drawing.Point(0, 0)
        Me.lstXMLFiles.Margin = New System.Windows.Forms.Padding(4)
        Me.lstXMLFiles.Name = "lstXMLFiles"
        Me.lstXMLFiles.Size = New System.Drawing.Size(256, 404)
        Me.lstXMLFiles.Sorted = True
        Me.lstXMLFiles.TabIndex = 0
        '
        'txtPreview
        '
        Me.txtPreview.Location = New System.Drawing.Point(0, 0)
        Me.txtPreview.Margin = New System.Windows.Forms.Padding(4)
        Me.txtPreview.Multiline = True
        Me.txtPreview.Name = "txtPreview"
        Me.txtPreview.ReadOnly = True
        Me.txtPreview.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtPreview.Size = New System.Drawing.Size(508, 411)
        Me.txtPreview.TabIndex = 0
        Me.txtPreview.WordWrap = False
        '
        'tlsMain
        '
        Me.tlsMain.Dock = System.Windows.Forms.DockStyle.None
        Me.tlsMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnOpen, Me.btnAddFile, Me.btnRemoveFile, Me.btnSeparator1, Me.btnSaveLog, Me.btnPrintLog, Me.btnSeperator2, Me.btnTestParse, Me.btnParse, Me.btnSeparator3, Me.btnResetDatabase})
        Me.tlsMain.Location = New System.Drawing.Point(3, 0)
        Me.tlsMain.Name = "tlsMain"
        Me.tlsMain.Size = New System.Drawing.Size(307, 25)
        Me.tlsMain.TabIndex = 2
        '
        'btnOpen
        '
        Me.btnOpen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnOpen.Image = CType(resources.GetObject("btnOpen.Image"), System.Drawing.Image)
        Me.btnOpen.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnOpen.Name = "btnOpen"
        Me.btnOpen.Size = New System.Drawing.Size(23, 22)
        Me.btnOpen.Text = "&Open"
        '
        'btnAddFile
        '
        Me.btnAddFile.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnAddFile.Image = CType(resources.GetObject("btnAddFile.Image"), System.Drawing.Image)
        Me.btnAddFile.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnAddFile.Name = "btnAddFile"
        Me.btnAddFile.Size = New System.Drawing.Size(23, 22)
        Me.btnAddFile.Text = "Add File"
        '
        'btnRemoveFile
        '
        Me.btnRemoveFile.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnRemoveFile.Image = CType(resources.GetObject("btnRemoveFile.Image"), System.Drawing.Image)
        Me.btnRemoveFile.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnRemoveFile.Name = "btnRemoveFile"
        Me.btnRemoveFile.Size = New System.Drawing.Size(23, 22)
        Me.btnRemoveFile.Text = "Remove File"
        '
        'btnSeparator1
        '
        Me.btnSeparator1.Name = "btnSeparator1"
        Me.btnSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'btnSaveLog
        '
        Me.btnSaveLog.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnSaveLog.Image = CType(resources.GetObject("btnSaveLog.Image"), System.Drawing.Image)
        Me.btnSaveLog.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnSaveLog.Name = "btnSaveLog"
        Me.btnSaveLog.Size = New System.Drawing.Size(23, 22)
        Me.btnSaveLog.Text = "Save Log"
        '
        'btnPrintLog
        '
        Me.btnPrintLog.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnPrintLog.Image = CType(resources.GetObject("btnPrintLog.Image"), System.Drawing.Image)
        Me.btnPrintLog.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnPrintLog.Name = "btnPrintLog"
        Me.btnPrintLog.Size = New System.Drawing.Size(23, 22)
        Me.btnPrintLog.Text = "Print Log"
        '
        'btnSeperator2
        '
        Me.btnSeperator2.Name = "btnSeperator2"
        Me.btnSeperator2.Size = New System.Drawing.Size(6, 25)
        '
        'btnTestParse
        '
        Me.btnTestParse.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnTestParse.Image = CType(resources.GetObject("btnTestParse.Image"), System.Drawing.Image)
        Me.btnTestParse.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnTestParse.Name = "btnTestParse"
        Me.btnTestParse.Size = New System.Drawing.Size(23, 22)
        Me.btnTestParse.Text = "Test Parse"
        '
        'btnParse
        '
        Me.btnParse.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnParse.Image = CType(resources.GetObject("btnParse.Image"), System.Drawing.Image)
        Me.btnParse.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnParse.Name = "btnParse"
        Me.btnParse.Size = New System.Drawing.Size(23, 22)
        Me.btnParse.Text = "Parse"
        '
        'btnSeparator3
        '
        Me.btnSeparator3.Name = "btnSeparator3"
        Me.btnSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'btnResetDatabase
        '
        Me.btnResetDatabase.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnResetDatabase.Image = CType(resources.GetObject("btnResetDatabase.Image"), System.Drawing.Image)
        Me.btnResetDatabase.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnResetDatabase.Name = "btnResetDatabase"
        Me.btnResetDatabase.Size = New System.Drawing.Size(116, 22)
        Me.btnResetDatabase.Text = "Reset Database"
        '
        'dlgPrint
        '
        Me.dlgPrint.UseEXDialog = True
        '
        'dlgPrintPreview
        '
        Me.dlgPrintPreview.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.dlgPrintPreview.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.dlgPrintPreview.ClientSize = New System.Drawing.Size(400, 300)
        Me.dlgPrintPreview.Enabled = True
        Me.dlgPrintPreview.Icon = CType(resources.GetObject("dlgPrintPreview.Icon"), System.Drawing.Icon)
        Me.dlgPrintPreview.Name = "dlgPrintPreview"
        Me.dlgPrintPreview.Visible = False
        '
        'HelpProvider1
        '
        Me.HelpProvider1.HelpNamespace = ""
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(772, 500)
        Me.Controls.Add(Me.ToolStripContainer)
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.TableOfContents)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "frmMain"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "XML Parser"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        Me.MenuStrip.ResumeLayout(False)
        Me.MenuStrip.PerformLayout()
        Me.ToolStripContainer.BottomToolStripPanel.ResumeLayout(False)
        Me.ToolStripContainer.BottomToolStripPanel.PerformLayout()
        Me.ToolStripContainer.ContentPanel.ResumeLayout(False)
        Me.ToolStripContainer.TopToolStripPanel.ResumeLayout(False)
        Me.ToolStripContainer.TopToolStripPanel.PerformLayout()
        Me.ToolStripContainer.ResumeLayout(False)
        Me.ToolStripContainer.PerformLayout()
        Me.SplitContainer.Panel1.ResumeLayout(False)
        Me.SplitContainer.Panel2.ResumeLayout(False)
        Me.SplitContainer.Panel2.PerformLayout()
        Me.SplitContainer.ResumeLayout(False)
        Me.tlsMain.ResumeLayout(False)
        Me.tlsMain.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents MenuStrip As System.Windows.Forms.MenuStrip
    Friend WithEvents ToolStripContainer As System.Windows.Forms.ToolStripContainer
    Friend WithEvents mnuFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOpen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSeperator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuSave As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuPrint As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPreview As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSeparator3 As System.Windows.Forms.ToolStripSeparator
End Class
