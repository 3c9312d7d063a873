<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
        Me.components = New System.ComponentModel.Container
        Me.tvStructBrowser = New System.Windows.Forms.TreeView
        Me.ContextStripDuplicateRecord = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmsDuplicateRecord = New System.Windows.Forms.ToolStripMenuItem
        Me.cmsRemoveRecord = New System.Windows.Forms.ToolStripMenuItem
        Me.pgStructProperties = New System.Windows.Forms.PropertyGrid
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuOpen = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuSave = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSaveAs = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuRecentFiles = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRecent1 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRecent2 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRecent3 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRecent4 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuAbout = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuCopyrightNotice = New System.Windows.Forms.ToolStripMenuItem
        Me.dlgOpenFile = New System.Windows.Forms.OpenFileDialog
        Me.dlgSaveFile = New System.Windows.Forms.SaveFileDialog
        Me.ContextStripChangeNumberFormat = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.DecimalToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.HexadecimalToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.BinaryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ExportDeviceFileToXMLToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ImportDeviceFileFromXMLToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.ContextStripDuplicateRecord.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.ContextStripChangeNumberFormat.SuspendLayout()
        Me.SuspendLayout()
        '
        'tvStructBrowser
        '
        Me.tvStructBrowser.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.tvStructBrowser.ContextMenuStrip = Me.ContextStripDuplicateRecord
        Me.tvStructBrowser.Location = New System.Drawing.Point(12, 27)
        Me.tvStructBrowser.Name = "tvStructBrowser"
        Me.tvStructBrowser.Size = New System.Drawing.Size(264, 439)
        Me.tvStructBrowser.TabIndex = 3
        '
        'ContextStripDuplicateRecord
        '
        Me.ContextStripDuplicateRecord.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmsDuplicateRecord, Me.cmsRemoveRecord})
        Me.ContextStripDuplicateRecord.Name = "ContextStripDuplicateRecord"
        Me.ContextStripDuplicateRecord.Size = New System.Drawing.Size(152, 48)
        '
        'cmsDuplicateRecord
        '
        Me.cmsDuplicateRecord.Name = "cmsDuplicateRecord"
        Me.cmsDuplicateRecord.Size = New System.Drawing.Size(151, 22)
        Me.cmsDuplicateRecord.Text = "&Duplicate Item"
        '
        'cmsRemoveRecord
        '
        Me.cmsRemoveRecord.Name = "cmsRemoveRecord"
        Me.cmsRemoveRecord.Size = New System.Drawing.Size(151, 22)
        Me.cmsRemoveRecord.Text = "&Remove Item"
        '
        'pgStructProperties
        '
        Me.pgStructProperties.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pgStructProperties.Location = New System.Drawing.Point(282, 27)
        Me.pgStructProperties.Name = "pgStructProperties"
        Me.pgStructProperties.PropertySort = System.Windows.Forms.PropertySort.NoSort
        Me.pgStructProperties.Size = New System.Drawing.Size(371, 439)
        Me.pgStructProperties.TabIndex = 8
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(665, 24)
        Me.MenuStrip1.TabIndex = 9
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuOpen, Me.ToolStripMenuItem2, Me.mnuSave, Me.mnuSaveAs, Me.ToolStripMenuItem1, Me.mnuRecentFiles, Me.ToolStripMenuItem4, Me.ImportDeviceFileFromXMLToolStripMenuItem, Me.ExportDeviceFileToXMLToolStripMenuItem, Me.ToolStripSeparator1, Me.mnuExit})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.FileToolStripMenuItem.Text = "&File"
        '
        'mnuOpen
        '
        Me.mnuOpen.Name = "mnuOpen"
        Me.mnuOpen.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.mnuOpen.Size = New System.Drawing.Size(219, 22)
        Me.mnuOpen.Text = "&Open File..."
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(216, 6)
        '
        'mnuSave
        '
        Me.mnuSave.Name = "mnuSave"
        Me.mnuSave.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.mnuSave.Size = New System.Drawing.Size(219, 22)
        Me.mnuSave.Text = "&Save"
        '
        'mnuSaveAs
        '
        Me.mnuSaveAs.Name = "mnuSaveAs"
        Me.mnuSaveAs.Size = New System.Drawing.Size(219, 22)
        Me.mnuSaveAs.Text = "Save &As..."
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(216, 6)
        '
        'mnuRecentFiles
        '
        Me.mnuRecentFiles.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuRecent1, Me.mnuRecent2, Me.mnuRecent3, Me.mnuRecent4})
        Me.mnuRecentFiles.Name = "mnuRecentFiles"
        Me.mnuRecentFiles.Size = New System.Drawing.Size(219, 22)
        Me.mnuRecentFiles.Text = "Recent &Files"
        '
        'mnuRecent1
        '
        Me.mnuRecent1.Name = "mnuRecent1"
        Me.mnuRecent1.Size = New System.Drawing.Size(173, 22)
        Me.mnuRecent1.Text = "&1. PKDeviceFile.dat"
        '
        'mnuRecent2
        '
        Me.mnuRecent2.Name = "mnuRecent2"
        Me.mnuRecent2.Size = New System.Drawing.Size(173, 22)
        Me.mnuRecent2.Text = "&2. PKDeviceFile.dat"
        '
        'mnuRecent3
        '
        Me.mnuRecent3.Name = "mnuRecent3"
        Me.mnuRecent3.Size = New System.Drawing.Size(173, 22)
        Me.mnuRecent3.Text = "&3. PKDeviceFile.dat"
        '
        'mnuRecent4
        '
        Me.mnuRecent4.Name = "mnuRecent4"
        Me.mnuRecent4.Size = New System.Drawing.Size(173, 22)
        Me.mnuRecent4.Text = "&4. PKDeviceFile.dat"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(216, 6)
        '
        'mnuExit
        '
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.X), System.Windows.Forms.Keys)
        Me.mnuExit.Size = New System.Drawing.Size(219, 22)
        Me.mnuExit.Text = "E&xit"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuHelp, Me.ToolStripMenuItem3, Me.mnuAbout, Me.mnuCopyrightNotice})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.HelpToolStripMenuItem.Text = "&Help"
        '
        'mnuHelp
        '
        Me.mnuHelp.Name = "mnuHelp"
        Me.mnuHelp.ShortcutKeys = System.Windows.Forms.Keys.F1
        Me.mnuHelp.Size = New System.Drawing.Size(174, 22)
        Me.mnuHelp.Text = "&Help"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(171, 6)
        '
        'mnuAbout
        '
        Me.mnuAbout.Name = "mnuAbout"
        Me.mnuAbout.Size = New System.Drawing.Size(174, 22)
        Me.mnuAbout.Text = "&About..."
        '
        'mnuCopyrightNotice
        '
        Me.mnuCopyrightNotice.Name = "mnuCopyrightNotice"
        Me.mnuCopyrightNotice.Size = New System.Drawing.Size(174, 22)
        Me.mnuCopyrightNotice.Text = "Copyright Notice..."
        '
        'ContextStripChangeNumberFormat
        '
        Me.ContextStripChangeNumberFormat.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DecimalToolStripMenuItem, Me.HexadecimalToolStripMenuItem, Me.BinaryToolStripMenuItem})
        Me.ContextStripChangeNumberFormat.Name = "ContextStripChangeNumberFormat"
        Me.ContextStripChangeNumberFormat.Size = New System.Drawing.Size(143, 70)
        '
        'DecimalToolStripMenuItem
        '
        Me.DecimalToolStripMenuItem.CheckOnClick = True
        Me.DecimalToolStripMenuItem.Name = "DecimalToolStripMenuItem"
        Me.DecimalToolStripMenuItem.Size = New System.Drawing.Size(142, 22)
        Me.DecimalToolStripMenuItem.Text = "&Decimal"
        '
        'HexadecimalToolStripMenuItem
        '
        Me.HexadecimalToolStripMenuItem.Name = "HexadecimalToolStripMenuItem"
        Me.HexadecimalToolStripMenuItem.Size = New System.Drawing.Size(142, 22)
        Me.HexadecimalToolStripMenuItem.Text = "&Hexadecimal"
        '
        'BinaryToolStripMenuItem
        '
        Me.BinaryToolStripMenuItem.Name = "BinaryToolStripMenuItem"
        Me.BinaryToolStripMenuItem.Size = New System.Drawing.Size(142, 22)
        Me.BinaryToolStripMenuItem.Text = "&Binary"
        '
        'ExportDeviceFileToXMLToolStripMenuItem
        '
        Me.ExportDeviceFileToXMLToolStripMenuItem.Name = "ExportDeviceFileToXMLToolStripMenuItem"
        Me.ExportDeviceFileToXMLToolStripMenuItem.Size = New System.Drawing.Size(219, 22)
        Me.ExportDeviceFileToXMLToolStripMenuItem.Text = "&Export Device File to XML..."
        '
        'ImportDeviceFileFromXMLToolStripMenuItem
        '
        Me.ImportDeviceFileFromXMLToolStripMenuItem.Name = "ImportDeviceFileFromXMLToolStripMenuItem"
        Me.ImportDeviceFileFromXMLToolStripMenuItem.Size = New System.Drawing.Size(234, 22)
        Me.ImportDeviceFileFromXMLToolStripMenuItem.Text = "&Import Device File from XML..."
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(216, 6)
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(665, 478)
        Me.Controls.Add(Me.pgStructProperties)
        Me.Controls.Add(Me.tvStructBrowser)
        Me.Controls.Add(Me.MenuStrip1)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "Form1"
        Me.Text = "PICkit2 Data File Editor"
        Me.ContextStripDuplicateRecord.ResumeLayout(False)
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ContextStripChangeNumberFormat.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tvStructBrowser As System.Windows.Forms.TreeView
    Friend WithEvents pgStructProperties As System.Windows.Forms.PropertyGrid
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOpen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuSave As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSaveAs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuRecentFiles As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRecent1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRecent2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRecent3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRecent4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuAbout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents dlgOpenFile As System.Windows.Forms.OpenFileDialog
    Friend WithEvents dlgSaveFile As System.Windows.Forms.SaveFileDialog
    Friend WithEvents cmsDuplicateRecord As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextStripDuplicateRecord As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cmsRemoveRecord As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCopyrightNotice As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ContextStripChangeNumberFormat As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents DecimalToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HexadecimalToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BinaryToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImportDeviceFileFromXMLToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExportDeviceFileToXMLToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator

End Class
