<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents cmdAddAll As System.Windows.Forms.Button
	Public WithEvents Dir1 As Microsoft.VisualBasic.Compatibility.VB6.DirListBox
	Public WithEvents txtLoadSize As System.Windows.Forms.TextBox
	Public WithEvents fileBox As Microsoft.VisualBasic.Compatibility.VB6.FileListBox
	Public WithEvents cmdLdList As System.Windows.Forms.Button
	Public WithEvents cmdClear As System.Windows.Forms.Button
	Public WithEvents cmdAddFile As System.Windows.Forms.Button
	Public WithEvents cmdLdFlash As System.Windows.Forms.Button
	Public WithEvents cmdReboot As System.Windows.Forms.Button
	Public WithEvents lstFiles As System.Windows.Forms.ListBox
	Public WithEvents lblLoadSize As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents lblAddFile As System.Windows.Forms.Label
	Public WithEvents lblFiles As System.Windows.Forms.Label
	Public WithEvents frmConfig As System.Windows.Forms.GroupBox
	Public WithEvents txtResults As System.Windows.Forms.TextBox
	Public WithEvents frmResults As System.Windows.Forms.GroupBox
	Public WithEvents Timer2 As System.Windows.Forms.Timer
	Public cdbHelpOpen As System.Windows.Forms.OpenFileDialog
	Public cdbHelpSave As System.Windows.Forms.SaveFileDialog
	Public cdbHelpFont As System.Windows.Forms.FontDialog
	Public cdbHelpColor As System.Windows.Forms.ColorDialog
	Public cdbHelpPrint As System.Windows.Forms.PrintDialog
	Public WithEvents cmdFindSrvrs As System.Windows.Forms.Button
	Public WithEvents combSrvrs As System.Windows.Forms.ComboBox
	Public WithEvents cmdLink As System.Windows.Forms.Button
	Public WithEvents lblFound As System.Windows.Forms.Label
	Public WithEvents frmCtlrAddr As System.Windows.Forms.GroupBox
    Public WithEvents cmdHelp As System.Windows.Forms.Button
    Public WithEvents txtRev As System.Windows.Forms.TextBox
    Public WithEvents txtError As System.Windows.Forms.TextBox
    Public WithEvents cmdExit As System.Windows.Forms.Button
    Public WithEvents ImageLogo As System.Windows.Forms.PictureBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdLdList = New System.Windows.Forms.Button
        Me.cmdClear = New System.Windows.Forms.Button
        Me.cmdAddFile = New System.Windows.Forms.Button
        Me.cmdLdFlash = New System.Windows.Forms.Button
        Me.cmdReboot = New System.Windows.Forms.Button
        Me.lstFiles = New System.Windows.Forms.ListBox
        Me.txtResults = New System.Windows.Forms.TextBox
        Me.cmdFindSrvrs = New System.Windows.Forms.Button
        Me.combSrvrs = New System.Windows.Forms.ComboBox
        Me.cmdLink = New System.Windows.Forms.Button
        Me.cmdHelp = New System.Windows.Forms.Button
        Me.cmdExit = New System.Windows.Forms.Button
        Me.frmConfig = New System.Windows.Forms.GroupBox
        Me.cmdAddAll = New System.Windows.Forms.Button
        Me.Dir1 = New Microsoft.VisualBasic.Compatibility.VB6.DirListBox
        Me.txtLoadSize = New System.Windows.Forms.TextBox
        Me.fileBox = New Microsoft.VisualBasic.Compatibility.VB6.FileListBox
        Me.lblLoadSize = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblAddFile = New System.Windows.Forms.Label
        Me.lblFiles = New System.Windows.Forms.Label
        Me.frmResults = New System.Windows.Forms.GroupBox
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.cdbHelpOpen = New System.Windows.Forms.OpenFileDialog
        Me.cdbHelpSave = New System.Windows.Forms.SaveFileDialog
        Me.cdbHelpFont = New System.Windows.Forms.FontDialog
        Me.cdbHelpColor = New System.Windows.Forms.ColorDialog
        Me.cdbHelpPrint = New System.Windows.Forms.PrintDialog
        Me.frmCtlrAddr = New System.Windows.Forms.GroupBox
        Me.lblFound = New System.Windows.Forms.Label
        Me.txtRev = New System.Windows.Forms.TextBox
        Me.txtError = New System.Windows.Forms.TextBox
        Me.ImageLogo = New System.Windows.Forms.PictureBox
        Me.frmConfig.SuspendLayout()
        Me.frmResults.SuspendLayout()
        Me.frmCtlrAddr.SuspendLayout()
        CType(Me.ImageLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdLdList
        '
        Me.cmdLdList.BackColor = System.Drawing.SystemColors.Control
        Me.cmdLdList.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdLdList.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdLdList.Location = New System.Drawing.Point(490, 30)
        Me.cmdLdList.Name = "cmdLdList"
        Me.cmdLdList.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdLdList.Size = New System.Drawing.Size(189, 52)
        Me.cmdLdList.TabIndex = 19
        Me.cmdLdList.Text = "Load List from  'userlist.txt'"
        Me.ToolTip1.SetToolTip(Me.cmdLdList, "Loads List box with files listed in userlist.txt file")
        Me.cmdLdList.UseVisualStyleBackColor = False
        '
        'cmdClear
        '
        Me.cmdClear.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClear.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdClear.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdClear.Location = New System.Drawing.Point(490, 230)
        Me.cmdClear.Name = "cmdClear"
        Me.cmdClear.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdClear.Size = New System.Drawing.Size(189, 32)
        Me.cmdClear.TabIndex = 16
        Me.cmdClear.Text = "Clear List"
        Me.ToolTip1.SetToolTip(Me.cmdClear, "Press to clear the File List Box")
        Me.cmdClear.UseVisualStyleBackColor = False
        '
        'cmdAddFile
        '
        Me.cmdAddFile.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAddFile.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAddFile.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAddFile.Location = New System.Drawing.Point(490, 150)
        Me.cmdAddFile.Name = "cmdAddFile"
        Me.cmdAddFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAddFile.Size = New System.Drawing.Size(189, 32)
        Me.cmdAddFile.TabIndex = 15
        Me.cmdAddFile.Text = "Add Selected File"
        Me.ToolTip1.SetToolTip(Me.cmdAddFile, "Adds individual file name to the File List Box")
        Me.cmdAddFile.UseVisualStyleBackColor = False
        '
        'cmdLdFlash
        '
        Me.cmdLdFlash.BackColor = System.Drawing.SystemColors.Control
        Me.cmdLdFlash.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdLdFlash.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdLdFlash.Location = New System.Drawing.Point(490, 270)
        Me.cmdLdFlash.Name = "cmdLdFlash"
        Me.cmdLdFlash.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdLdFlash.Size = New System.Drawing.Size(189, 52)
        Me.cmdLdFlash.TabIndex = 14
        Me.cmdLdFlash.Text = "   Upload List and          Save in Flash"
        Me.ToolTip1.SetToolTip(Me.cmdLdFlash, "Press to save listed files to 80xx flash")
        Me.cmdLdFlash.UseVisualStyleBackColor = False
        '
        'cmdReboot
        '
        Me.cmdReboot.BackColor = System.Drawing.SystemColors.Control
        Me.cmdReboot.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdReboot.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdReboot.Location = New System.Drawing.Point(490, 330)
        Me.cmdReboot.Name = "cmdReboot"
        Me.cmdReboot.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdReboot.Size = New System.Drawing.Size(189, 32)
        Me.cmdReboot.TabIndex = 13
        Me.cmdReboot.Text = "Reboot Unit"
        Me.ToolTip1.SetToolTip(Me.cmdReboot, "Press to re-boot the unit")
        Me.cmdReboot.UseVisualStyleBackColor = False
        '
        'lstFiles
        '
        Me.lstFiles.BackColor = System.Drawing.SystemColors.Window
        Me.lstFiles.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstFiles.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstFiles.ItemHeight = 16
        Me.lstFiles.Items.AddRange(New Object() {"lstFiles"})
        Me.lstFiles.Location = New System.Drawing.Point(6, 57)
        Me.lstFiles.Name = "lstFiles"
        Me.lstFiles.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstFiles.Size = New System.Drawing.Size(478, 132)
        Me.lstFiles.TabIndex = 10
        Me.ToolTip1.SetToolTip(Me.lstFiles, "Displays added file names")
        '
        'txtResults
        '
        Me.txtResults.AcceptsReturn = True
        Me.txtResults.BackColor = System.Drawing.SystemColors.Window
        Me.txtResults.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtResults.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtResults.Location = New System.Drawing.Point(20, 20)
        Me.txtResults.MaxLength = 0
        Me.txtResults.Multiline = True
        Me.txtResults.Name = "txtResults"
        Me.txtResults.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtResults.Size = New System.Drawing.Size(452, 62)
        Me.txtResults.TabIndex = 9
        Me.ToolTip1.SetToolTip(Me.txtResults, "Displays program messages")
        '
        'cmdFindSrvrs
        '
        Me.cmdFindSrvrs.BackColor = System.Drawing.SystemColors.Control
        Me.cmdFindSrvrs.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdFindSrvrs.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdFindSrvrs.Location = New System.Drawing.Point(10, 20)
        Me.cmdFindSrvrs.Name = "cmdFindSrvrs"
        Me.cmdFindSrvrs.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdFindSrvrs.Size = New System.Drawing.Size(92, 41)
        Me.cmdFindSrvrs.TabIndex = 7
        Me.cmdFindSrvrs.Text = "Find Server"
        Me.ToolTip1.SetToolTip(Me.cmdFindSrvrs, "Scans for VXI-11 Services (Interfaces aka Controllers)")
        Me.cmdFindSrvrs.UseVisualStyleBackColor = False
        '
        'combSrvrs
        '
        Me.combSrvrs.BackColor = System.Drawing.SystemColors.Window
        Me.combSrvrs.Cursor = System.Windows.Forms.Cursors.Default
        Me.combSrvrs.ForeColor = System.Drawing.SystemColors.WindowText
        Me.combSrvrs.Location = New System.Drawing.Point(120, 30)
        Me.combSrvrs.Name = "combSrvrs"
        Me.combSrvrs.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.combSrvrs.Size = New System.Drawing.Size(242, 24)
        Me.combSrvrs.TabIndex = 6
        Me.ToolTip1.SetToolTip(Me.combSrvrs, "Select a found server or enter a server name before creating server link")
        '
        'cmdLink
        '
        Me.cmdLink.BackColor = System.Drawing.SystemColors.Control
        Me.cmdLink.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdLink.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdLink.Location = New System.Drawing.Point(370, 20)
        Me.cmdLink.Name = "cmdLink"
        Me.cmdLink.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdLink.Size = New System.Drawing.Size(102, 42)
        Me.cmdLink.TabIndex = 5
        Me.cmdLink.Text = "Select and Create Link"
        Me.ToolTip1.SetToolTip(Me.cmdLink, "Creates VXI-11 link to selected server")
        Me.cmdLink.UseVisualStyleBackColor = False
        '
        'cmdHelp
        '
        Me.cmdHelp.BackColor = System.Drawing.SystemColors.Control
        Me.cmdHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdHelp.Location = New System.Drawing.Point(560, 50)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdHelp.Size = New System.Drawing.Size(115, 32)
        Me.cmdHelp.TabIndex = 3
        Me.cmdHelp.Text = "Help"
        Me.ToolTip1.SetToolTip(Me.cmdHelp, "Displays help file")
        Me.cmdHelp.UseVisualStyleBackColor = False
        '
        'cmdExit
        '
        Me.cmdExit.BackColor = System.Drawing.SystemColors.Control
        Me.cmdExit.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdExit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdExit.Location = New System.Drawing.Point(660, 603)
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdExit.Size = New System.Drawing.Size(77, 32)
        Me.cmdExit.TabIndex = 0
        Me.cmdExit.Text = "Exit"
        Me.ToolTip1.SetToolTip(Me.cmdExit, "Exits the program")
        Me.cmdExit.UseVisualStyleBackColor = False
        '
        'frmConfig
        '
        Me.frmConfig.BackColor = System.Drawing.SystemColors.Control
        Me.frmConfig.Controls.Add(Me.cmdAddAll)
        Me.frmConfig.Controls.Add(Me.Dir1)
        Me.frmConfig.Controls.Add(Me.txtLoadSize)
        Me.frmConfig.Controls.Add(Me.fileBox)
        Me.frmConfig.Controls.Add(Me.cmdLdList)
        Me.frmConfig.Controls.Add(Me.cmdClear)
        Me.frmConfig.Controls.Add(Me.cmdAddFile)
        Me.frmConfig.Controls.Add(Me.cmdLdFlash)
        Me.frmConfig.Controls.Add(Me.cmdReboot)
        Me.frmConfig.Controls.Add(Me.lstFiles)
        Me.frmConfig.Controls.Add(Me.lblLoadSize)
        Me.frmConfig.Controls.Add(Me.Label1)
        Me.frmConfig.Controls.Add(Me.lblAddFile)
        Me.frmConfig.Controls.Add(Me.lblFiles)
        Me.frmConfig.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frmConfig.Location = New System.Drawing.Point(6, 220)
        Me.frmConfig.Name = "frmConfig"
        Me.frmConfig.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frmConfig.Size = New System.Drawing.Size(695, 382)
        Me.frmConfig.TabIndex = 11
        Me.frmConfig.TabStop = False
        Me.frmConfig.Text = "HMTL pages and files to be uploaded for the WebService"
        '
        'cmdAddAll
        '
        Me.cmdAddAll.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAddAll.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAddAll.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAddAll.Location = New System.Drawing.Point(490, 190)
        Me.cmdAddAll.Name = "cmdAddAll"
        Me.cmdAddAll.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAddAll.Size = New System.Drawing.Size(189, 32)
        Me.cmdAddAll.TabIndex = 25
        Me.cmdAddAll.Text = "Add All Files"
        Me.cmdAddAll.UseVisualStyleBackColor = False
        '
        'Dir1
        '
        Me.Dir1.BackColor = System.Drawing.SystemColors.Window
        Me.Dir1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Dir1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Dir1.FormattingEnabled = True
        Me.Dir1.IntegralHeight = False
        Me.Dir1.Location = New System.Drawing.Point(260, 254)
        Me.Dir1.Name = "Dir1"
        Me.Dir1.Size = New System.Drawing.Size(222, 116)
        Me.Dir1.TabIndex = 24
        '
        'txtLoadSize
        '
        Me.txtLoadSize.AcceptsReturn = True
        Me.txtLoadSize.BackColor = System.Drawing.SystemColors.Window
        Me.txtLoadSize.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLoadSize.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtLoadSize.Location = New System.Drawing.Point(490, 120)
        Me.txtLoadSize.MaxLength = 0
        Me.txtLoadSize.Name = "txtLoadSize"
        Me.txtLoadSize.ReadOnly = True
        Me.txtLoadSize.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtLoadSize.Size = New System.Drawing.Size(189, 22)
        Me.txtLoadSize.TabIndex = 22
        '
        'fileBox
        '
        Me.fileBox.BackColor = System.Drawing.SystemColors.Window
        Me.fileBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.fileBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.fileBox.FormattingEnabled = True
        Me.fileBox.Location = New System.Drawing.Point(6, 254)
        Me.fileBox.Name = "fileBox"
        Me.fileBox.Pattern = "*gif;*.html;*.jpg;*.png; *.css; *xsd; *.png; *hgl"
        Me.fileBox.Size = New System.Drawing.Size(240, 116)
        Me.fileBox.TabIndex = 21
        '
        'lblLoadSize
        '
        Me.lblLoadSize.BackColor = System.Drawing.SystemColors.Control
        Me.lblLoadSize.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLoadSize.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLoadSize.Location = New System.Drawing.Point(490, 90)
        Me.lblLoadSize.Name = "lblLoadSize"
        Me.lblLoadSize.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLoadSize.Size = New System.Drawing.Size(189, 22)
        Me.lblLoadSize.TabIndex = 23
        Me.lblLoadSize.Text = "Current Load Size (kbytes)"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(6, 223)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(476, 22)
        Me.Label1.TabIndex = 20
        Me.Label1.Text = "Double-click the selected file to refresh the file and directory list boxes."
        '
        'lblAddFile
        '
        Me.lblAddFile.BackColor = System.Drawing.SystemColors.Control
        Me.lblAddFile.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAddFile.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAddFile.Location = New System.Drawing.Point(6, 193)
        Me.lblAddFile.Name = "lblAddFile"
        Me.lblAddFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAddFile.Size = New System.Drawing.Size(478, 30)
        Me.lblAddFile.TabIndex = 18
        Me.lblAddFile.Text = "Caution:  The list must include 404.html, 500.html and index.html files"
        '
        'lblFiles
        '
        Me.lblFiles.BackColor = System.Drawing.SystemColors.Desktop
        Me.lblFiles.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFiles.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.lblFiles.Location = New System.Drawing.Point(6, 22)
        Me.lblFiles.Name = "lblFiles"
        Me.lblFiles.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFiles.Size = New System.Drawing.Size(480, 32)
        Me.lblFiles.TabIndex = 12
        Me.lblFiles.Text = " Enter file names in the window below and press the  'Add File'  button"
        '
        'frmResults
        '
        Me.frmResults.BackColor = System.Drawing.SystemColors.Control
        Me.frmResults.Controls.Add(Me.txtResults)
        Me.frmResults.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frmResults.Location = New System.Drawing.Point(20, 120)
        Me.frmResults.Name = "frmResults"
        Me.frmResults.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frmResults.Size = New System.Drawing.Size(492, 92)
        Me.frmResults.TabIndex = 8
        Me.frmResults.TabStop = False
        Me.frmResults.Text = "Find Server Results"
        '
        'Timer2
        '
        Me.Timer2.Enabled = True
        Me.Timer2.Interval = 60000
        '
        'cdbHelpOpen
        '
        Me.cdbHelpOpen.FileName = "GPIBkybd2.htm"
        '
        'frmCtlrAddr
        '
        Me.frmCtlrAddr.BackColor = System.Drawing.SystemColors.Control
        Me.frmCtlrAddr.Controls.Add(Me.cmdFindSrvrs)
        Me.frmCtlrAddr.Controls.Add(Me.combSrvrs)
        Me.frmCtlrAddr.Controls.Add(Me.cmdLink)
        Me.frmCtlrAddr.Controls.Add(Me.lblFound)
        Me.frmCtlrAddr.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frmCtlrAddr.Location = New System.Drawing.Point(20, 30)
        Me.frmCtlrAddr.Name = "frmCtlrAddr"
        Me.frmCtlrAddr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frmCtlrAddr.Size = New System.Drawing.Size(492, 77)
        Me.frmCtlrAddr.TabIndex = 4
        Me.frmCtlrAddr.TabStop = False
        Me.frmCtlrAddr.Text = "VXI-11 Servers"
        '
        'lblFound
        '
        Me.lblFound.BackColor = System.Drawing.SystemColors.Control
        Me.lblFound.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFound.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFound.Location = New System.Drawing.Point(190, 10)
        Me.lblFound.Name = "lblFound"
        Me.lblFound.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFound.Size = New System.Drawing.Size(112, 22)
        Me.lblFound.TabIndex = 17
        Me.lblFound.Text = "Found Servers"
        '
        'txtRev
        '
        Me.txtRev.AcceptsReturn = True
        Me.txtRev.BackColor = System.Drawing.SystemColors.InactiveBorder
        Me.txtRev.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtRev.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtRev.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtRev.Location = New System.Drawing.Point(350, 608)
        Me.txtRev.MaxLength = 0
        Me.txtRev.Multiline = True
        Me.txtRev.Name = "txtRev"
        Me.txtRev.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtRev.Size = New System.Drawing.Size(272, 20)
        Me.txtRev.TabIndex = 2
        '
        'txtError
        '
        Me.txtError.AcceptsReturn = True
        Me.txtError.BackColor = System.Drawing.SystemColors.Window
        Me.txtError.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtError.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtError.Location = New System.Drawing.Point(20, 0)
        Me.txtError.MaxLength = 0
        Me.txtError.Name = "txtError"
        Me.txtError.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtError.Size = New System.Drawing.Size(772, 22)
        Me.txtError.TabIndex = 1
        Me.txtError.Visible = False
        '
        'ImageLogo
        '
        Me.ImageLogo.Cursor = System.Windows.Forms.Cursors.Default
        Me.ImageLogo.Image = CType(resources.GetObject("ImageICS.Image"), System.Drawing.Image)
        Me.ImageLogo.Location = New System.Drawing.Point(520, 140)
        Me.ImageLogo.Name = "ImageLogo"
        Me.ImageLogo.Size = New System.Drawing.Size(195, 64)
        Me.ImageLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.ImageLogo.TabIndex = 12
        Me.ImageLogo.TabStop = False
        '
        'MainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(755, 641)
        Me.Controls.Add(Me.frmConfig)
        Me.Controls.Add(Me.frmResults)
        Me.Controls.Add(Me.frmCtlrAddr)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.txtRev)
        Me.Controls.Add(Me.txtError)
        Me.Controls.Add(Me.cmdExit)
        Me.Controls.Add(Me.ImageLogo)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(5, 29)
        Me.Name = "MainForm"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text = "Contoso VXI-11 HTML File Load Program"
        Me.frmConfig.ResumeLayout(False)
        Me.frmConfig.PerformLayout()
        Me.frmResults.ResumeLayout(False)
        Me.frmResults.PerformLayout()
        Me.frmCtlrAddr.ResumeLayout(False)
        CType(Me.ImageLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region 
End Class
