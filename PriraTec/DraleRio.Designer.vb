<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DraleRio
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = _
            New System.ComponentModel.ComponentResourceManager(GetType(DraleRio))
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.DownloadTabHelpButton = New System.Windows.Forms.Button
        Me.btnUnReceive = New System.Windows.Forms.Button
        Me.lblStatus = New System.Windows.Forms.Label
        Me.chkClearReader = New System.Windows.Forms.CheckBox
        Me.btnReceive = New System.Windows.Forms.Button
        Me.cmbRecvTimeZone = New System.Windows.Forms.ComboBox
        Me.btnCancel = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.lstReceived = New System.Windows.Forms.ListView
        Me.SerialNumber = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.ReceiptDate = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.iStatus = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.chkAll = New System.Windows.Forms.CheckBox
        Me.ProgressBar = New System.Windows.Forms.ProgressBar
        Me.btnFinish = New System.Windows.Forms.Button
        Me.txtRecvTime = New System.Windows.Forms.TextBox
        Me.lblRecvTime = New System.Windows.Forms.Label
        Me.lblRecvTimeZone = New System.Windows.Forms.Label
        Me.txtRecvDate = New System.Windows.Forms.TextBox
        Me.lblRecvDate = New System.Windows.Forms.Label
        Me.txtRecvDestination = New System.Windows.Forms.TextBox
        Me.lblrecvdestination = New System.Windows.Forms.Label
        Me.lstRead = New System.Windows.Forms.ListView
        Me.Label = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.iStatusRead = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.DownloadLabelsLabel = New System.Windows.Forms.Label
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.SetttingsTabHelpButton = New System.Windows.Forms.Button
        Me.ReaderGroupBox = New System.Windows.Forms.GroupBox
        Me.AddressEtc = New System.Windows.Forms.Label
        Me.ReaderAndSoftwareVersionLabel = New System.Windows.Forms.Label
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.btnClearReaderNow = New System.Windows.Forms.Button
        Me.btnViewLog = New System.Windows.Forms.Button
        Me.btnOpenLogFolder = New System.Windows.Forms.Button
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.chkZoomTool = New System.Windows.Forms.CheckBox
        Me.btnBrowse = New System.Windows.Forms.Button
        Me.txtSaveFolder = New System.Windows.Forms.TextBox
        Me.cmbTemperatureScale = New System.Windows.Forms.ComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.chkPQI = New System.Windows.Forms.CheckBox
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(-6, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(589, 651)
        Me.TabControl1.SizeMode = System.Windows.Forms.TabSizeMode.FillToRight
        Me.TabControl1.TabIndex = 18
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.TabPage1.BackgroundImage = My.Resources.Resources.Download_Bkg_PK
        Me.TabPage1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.TabPage1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TabPage1.Controls.Add(Me.DownloadTabHelpButton)
        Me.TabPage1.Controls.Add(Me.btnUnReceive)
        Me.TabPage1.Controls.Add(Me.lblStatus)
        Me.TabPage1.Controls.Add(Me.chkClearReader)
        Me.TabPage1.Controls.Add(Me.btnReceive)
        Me.TabPage1.Controls.Add(Me.cmbRecvTimeZone)
        Me.TabPage1.Controls.Add(Me.btnCancel)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.lstReceived)
        Me.TabPage1.Controls.Add(Me.chkAll)
        Me.TabPage1.Controls.Add(Me.ProgressBar)
        Me.TabPage1.Controls.Add(Me.btnFinish)
        Me.TabPage1.Controls.Add(Me.txtRecvTime)
        Me.TabPage1.Controls.Add(Me.lblRecvTime)
        Me.TabPage1.Controls.Add(Me.lblRecvTimeZone)
        Me.TabPage1.Controls.Add(Me.txtRecvDate)
        Me.TabPage1.Controls.Add(Me.lblRecvDate)
        Me.TabPage1.Controls.Add(Me.txtRecvDestination)
        Me.TabPage1.Controls.Add(Me.lblrecvdestination)
        Me.TabPage1.Controls.Add(Me.lstRead)
        Me.TabPage1.Controls.Add(Me.DownloadLabelsLabel)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(581, 625)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Download"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'DownloadTabHelpButton
        '
        Me.DownloadTabHelpButton.BackColor = System.Drawing.Color.Transparent
        Me.DownloadTabHelpButton.FlatAppearance.BorderSize = 0
        Me.DownloadTabHelpButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.DownloadTabHelpButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DownloadTabHelpButton.Location = New System.Drawing.Point(493, 6)
        Me.DownloadTabHelpButton.Name = "DownloadTabHelpButton"
        Me.DownloadTabHelpButton.Size = New System.Drawing.Size(75, 23)
        Me.DownloadTabHelpButton.TabIndex = 11
        Me.DownloadTabHelpButton.Text = "&Help"
        Me.DownloadTabHelpButton.UseVisualStyleBackColor = False
        '
        'btnUnReceive
        '
        Me.btnUnReceive.BackColor = System.Drawing.Color.WhiteSmoke
        Me.btnUnReceive.Font = New System.Drawing.Font("Microsoft Sans Serif", 16.0!, System.Drawing.FontStyle.Bold)
        Me.btnUnReceive.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnUnReceive.Location = New System.Drawing.Point(230, 183)
        Me.btnUnReceive.Name = "btnUnReceive"
        Me.btnUnReceive.Size = New System.Drawing.Size(31, 32)
        Me.btnUnReceive.TabIndex = 7
        Me.btnUnReceive.Text = "<"
        Me.ToolTip1.SetToolTip(Me.btnUnReceive, "Un-Receive")
        Me.btnUnReceive.UseVisualStyleBackColor = False
        '
        'lblStatus
        '
        Me.lblStatus.BackColor = System.Drawing.SystemColors.Window
        Me.lblStatus.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblStatus.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblStatus.Location = New System.Drawing.Point(33, 517)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(516, 18)
        Me.lblStatus.TabIndex = 54
        Me.lblStatus.Text = "lblStatus"
        '
        'chkClearReader
        '
        Me.chkClearReader.AutoSize = True
        Me.chkClearReader.BackColor = System.Drawing.Color.Transparent
        Me.chkClearReader.Checked = Settings.Default.sClearReader
        Me.chkClearReader.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkClearReader.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Settings.Default, "sClearReader", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.chkClearReader.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chkClearReader.Location = New System.Drawing.Point(461, 467)
        Me.chkClearReader.Name = "chkClearReader"
        Me.chkClearReader.Size = New System.Drawing.Size(88, 17)
        Me.chkClearReader.TabIndex = 10
        Me.chkClearReader.Text = "Clear Reader"
        Me.chkClearReader.UseVisualStyleBackColor = False
        '
        'btnReceive
        '
        Me.btnReceive.BackColor = System.Drawing.Color.WhiteSmoke
        Me.btnReceive.Font = New System.Drawing.Font("Microsoft Sans Serif", 16.0!, System.Drawing.FontStyle.Bold)
        Me.btnReceive.Image = My.Resources.Resources.Receive
        Me.btnReceive.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnReceive.Location = New System.Drawing.Point(230, 145)
        Me.btnReceive.Name = "btnReceive"
        Me.btnReceive.Size = New System.Drawing.Size(31, 32)
        Me.btnReceive.TabIndex = 6
        Me.btnReceive.Text = "&Receive"
        Me.ToolTip1.SetToolTip(Me.btnReceive, "Receive")
        Me.btnReceive.UseVisualStyleBackColor = False
        '
        'cmbRecvTimeZone
        '
        Me.cmbRecvTimeZone.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRecvTimeZone.FormattingEnabled = True
        Me.cmbRecvTimeZone.Location = New System.Drawing.Point(282, 69)
        Me.cmbRecvTimeZone.Name = "cmbRecvTimeZone"
        Me.cmbRecvTimeZone.Size = New System.Drawing.Size(267, 21)
        Me.cmbRecvTimeZone.Sorted = True
        Me.cmbRecvTimeZone.TabIndex = 4
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.btnCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnCancel.Location = New System.Drawing.Point(282, 463)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 8
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label1.Location = New System.Drawing.Point(84, 106)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(78, 13)
        Me.Label1.TabIndex = 51
        Me.Label1.Text = "Labels Read"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label2.Location = New System.Drawing.Point(360, 105)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(102, 13)
        Me.Label2.TabIndex = 50
        Me.Label2.Text = "Labels Received"
        '
        'lstReceived
        '
        Me.lstReceived.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.SerialNumber, Me.ReceiptDate, Me.iStatus})
        Me.lstReceived.Location = New System.Drawing.Point(282, 123)
        Me.lstReceived.Name = "lstReceived"
        Me.lstReceived.Size = New System.Drawing.Size(267, 323)
        Me.lstReceived.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lstReceived.TabIndex = 7
        Me.lstReceived.TabStop = False
        Me.lstReceived.UseCompatibleStateImageBehavior = False
        Me.lstReceived.View = System.Windows.Forms.View.Details
        '
        'SerialNumber
        '
        Me.SerialNumber.DisplayIndex = 1
        Me.SerialNumber.Text = "Serial Number"
        Me.SerialNumber.Width = 125
        '
        'ReceiptDate
        '
        Me.ReceiptDate.DisplayIndex = 2
        Me.ReceiptDate.Text = "Receipt Date"
        Me.ReceiptDate.Width = 136
        '
        'iStatus
        '
        Me.iStatus.DisplayIndex = 0
        Me.iStatus.Text = ""
        Me.iStatus.Width = 0
        '
        'chkAll
        '
        Me.chkAll.AutoSize = True
        Me.chkAll.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chkAll.Location = New System.Drawing.Point(40, 105)
        Me.chkAll.Name = "chkAll"
        Me.chkAll.Size = New System.Drawing.Size(15, 14)
        Me.chkAll.TabIndex = 5
        Me.chkAll.UseVisualStyleBackColor = True
        '
        'ProgressBar
        '
        Me.ProgressBar.BackColor = System.Drawing.SystemColors.Window
        Me.ProgressBar.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ProgressBar.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.ProgressBar.Location = New System.Drawing.Point(33, 496)
        Me.ProgressBar.Name = "ProgressBar"
        Me.ProgressBar.Size = New System.Drawing.Size(516, 18)
        Me.ProgressBar.TabIndex = 53
        '
        'btnFinish
        '
        Me.btnFinish.BackColor = System.Drawing.Color.WhiteSmoke
        Me.btnFinish.Enabled = False
        Me.btnFinish.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnFinish.Location = New System.Drawing.Point(378, 463)
        Me.btnFinish.Name = "btnFinish"
        Me.btnFinish.Size = New System.Drawing.Size(75, 23)
        Me.btnFinish.TabIndex = 9
        Me.btnFinish.Text = "&Finish"
        Me.btnFinish.UseVisualStyleBackColor = False
        '
        'txtRecvTime
        '
        Me.txtRecvTime.Location = New System.Drawing.Point(101, 69)
        Me.txtRecvTime.Name = "txtRecvTime"
        Me.txtRecvTime.Size = New System.Drawing.Size(103, 20)
        Me.txtRecvTime.TabIndex = 2
        Me.txtRecvTime.Text = "Txt"
        '
        'lblRecvTime
        '
        Me.lblRecvTime.AutoSize = True
        Me.lblRecvTime.BackColor = System.Drawing.Color.Transparent
        Me.lblRecvTime.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblRecvTime.Location = New System.Drawing.Point(65, 72)
        Me.lblRecvTime.Name = "lblRecvTime"
        Me.lblRecvTime.Size = New System.Drawing.Size(30, 13)
        Me.lblRecvTime.TabIndex = 46
        Me.lblRecvTime.Text = "Time"
        '
        'lblRecvTimeZone
        '
        Me.lblRecvTimeZone.AutoSize = True
        Me.lblRecvTimeZone.BackColor = System.Drawing.Color.Transparent
        Me.lblRecvTimeZone.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblRecvTimeZone.Location = New System.Drawing.Point(218, 72)
        Me.lblRecvTimeZone.Name = "lblRecvTimeZone"
        Me.lblRecvTimeZone.Size = New System.Drawing.Size(58, 13)
        Me.lblRecvTimeZone.TabIndex = 44
        Me.lblRecvTimeZone.Text = "Time Zone"
        '
        'txtRecvDate
        '
        Me.txtRecvDate.Location = New System.Drawing.Point(101, 43)
        Me.txtRecvDate.Name = "txtRecvDate"
        Me.txtRecvDate.Size = New System.Drawing.Size(103, 20)
        Me.txtRecvDate.TabIndex = 1
        '
        'lblRecvDate
        '
        Me.lblRecvDate.AutoSize = True
        Me.lblRecvDate.BackColor = System.Drawing.Color.Transparent
        Me.lblRecvDate.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblRecvDate.Location = New System.Drawing.Point(25, 46)
        Me.lblRecvDate.Name = "lblRecvDate"
        Me.lblRecvDate.Size = New System.Drawing.Size(70, 13)
        Me.lblRecvDate.TabIndex = 42
        Me.lblRecvDate.Text = "Receipt Date"
        '
        'txtRecvDestination
        '
        Me.txtRecvDestination.DataBindings.Add(New System.Windows.Forms.Binding("Text", Settings.Default, "sRecvDestination", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.txtRecvDestination.Location = New System.Drawing.Point(282, 43)
        Me.txtRecvDestination.Name = "txtRecvDestination"
        Me.txtRecvDestination.Size = New System.Drawing.Size(267, 20)
        Me.txtRecvDestination.TabIndex = 3
        Me.txtRecvDestination.Text = Settings.Default.sRecvDestination
        '
        'lblrecvdestination
        '
        Me.lblrecvdestination.AutoSize = True
        Me.lblrecvdestination.BackColor = System.Drawing.Color.Transparent
        Me.lblrecvdestination.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblrecvdestination.Location = New System.Drawing.Point(228, 46)
        Me.lblrecvdestination.Name = "lblrecvdestination"
        Me.lblrecvdestination.Size = New System.Drawing.Size(48, 13)
        Me.lblrecvdestination.TabIndex = 39
        Me.lblrecvdestination.Text = "Location"
        '
        'lstRead
        '
        Me.lstRead.CheckBoxes = True
        Me.lstRead.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.Label, Me.iStatusRead})
        Me.lstRead.Location = New System.Drawing.Point(33, 123)
        Me.lstRead.Name = "lstRead"
        Me.lstRead.Size = New System.Drawing.Size(171, 323)
        Me.lstRead.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lstRead.TabIndex = 6
        Me.lstRead.TabStop = False
        Me.lstRead.UseCompatibleStateImageBehavior = False
        Me.lstRead.View = System.Windows.Forms.View.Details
        '
        'Label
        '
        Me.Label.DisplayIndex = 1
        Me.Label.Text = "Serial Number"
        Me.Label.Width = 160
        '
        'iStatusRead
        '
        Me.iStatusRead.DisplayIndex = 0
        Me.iStatusRead.Text = ""
        Me.iStatusRead.Width = 0
        '
        'DownloadLabelsLabel
        '
        Me.DownloadLabelsLabel.AutoEllipsis = True
        Me.DownloadLabelsLabel.BackColor = System.Drawing.Color.Transparent
        Me.DownloadLabelsLabel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.DownloadLabelsLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!)
        Me.DownloadLabelsLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.DownloadLabelsLabel.Location = New System.Drawing.Point(28, 6)
        Me.DownloadLabelsLabel.Name = "DownloadLabelsLabel"
        Me.DownloadLabelsLabel.Size = New System.Drawing.Size(444, 24)
        Me.DownloadLabelsLabel.TabIndex = 35
        Me.DownloadLabelsLabel.Text = "Download Labels"
        Me.DownloadLabelsLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.Color.WhiteSmoke
        Me.TabPage2.BackgroundImage = My.Resources.Resources.Settings_Bkg_PK
        Me.TabPage2.Controls.Add(Me.SetttingsTabHelpButton)
        Me.TabPage2.Controls.Add(Me.ReaderGroupBox)
        Me.TabPage2.Controls.Add(Me.AddressEtc)
        Me.TabPage2.Controls.Add(Me.ReaderAndSoftwareVersionLabel)
        Me.TabPage2.Controls.Add(Me.GroupBox4)
        Me.TabPage2.Controls.Add(Me.GroupBox2)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(581, 625)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Settings"
        '
        'SetttingsTabHelpButton
        '
        Me.SetttingsTabHelpButton.BackColor = System.Drawing.Color.Transparent
        Me.SetttingsTabHelpButton.FlatAppearance.BorderSize = 0
        Me.SetttingsTabHelpButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.SetttingsTabHelpButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SetttingsTabHelpButton.Location = New System.Drawing.Point(493, 6)
        Me.SetttingsTabHelpButton.Name = "SetttingsTabHelpButton"
        Me.SetttingsTabHelpButton.Size = New System.Drawing.Size(75, 23)
        Me.SetttingsTabHelpButton.TabIndex = 20
        Me.SetttingsTabHelpButton.Text = "&Help"
        Me.SetttingsTabHelpButton.UseVisualStyleBackColor = False
        '
        'ReaderGroupBox
        '
        Me.ReaderGroupBox.Location = New System.Drawing.Point(292, 168)
        Me.ReaderGroupBox.Name = "ReaderGroupBox"
        Me.ReaderGroupBox.Size = New System.Drawing.Size(236, 128)
        Me.ReaderGroupBox.TabIndex = 15
        Me.ReaderGroupBox.TabStop = False
        Me.ReaderGroupBox.Text = "Reader"
        '
        'AddressEtc
        '
        Me.AddressEtc.BackColor = System.Drawing.Color.Transparent
        Me.AddressEtc.Location = New System.Drawing.Point(44, 344)
        Me.AddressEtc.Name = "AddressEtc"
        Me.AddressEtc.Size = New System.Drawing.Size(484, 165)
        Me.AddressEtc.TabIndex = 18
        Me.AddressEtc.Text = "AddressEtc"
        Me.AddressEtc.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'ReaderAndSoftwareVersionLabel
        '
        Me.ReaderAndSoftwareVersionLabel.BackColor = System.Drawing.Color.Transparent
        Me.ReaderAndSoftwareVersionLabel.Location = New System.Drawing.Point(44, 316)
        Me.ReaderAndSoftwareVersionLabel.MinimumSize = New System.Drawing.Size(10, 0)
        Me.ReaderAndSoftwareVersionLabel.Name = "ReaderAndSoftwareVersionLabel"
        Me.ReaderAndSoftwareVersionLabel.Size = New System.Drawing.Size(484, 19)
        Me.ReaderAndSoftwareVersionLabel.TabIndex = 17
        Me.ReaderAndSoftwareVersionLabel.Text = "Software version X.X.XX - Reader version Y.Y.Y"
        Me.ReaderAndSoftwareVersionLabel.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.btnClearReaderNow)
        Me.GroupBox4.Controls.Add(Me.btnViewLog)
        Me.GroupBox4.Controls.Add(Me.btnOpenLogFolder)
        Me.GroupBox4.Location = New System.Drawing.Point(47, 168)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(135, 128)
        Me.GroupBox4.TabIndex = 11
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Utilities"
        '
        'btnClearReaderNow
        '
        Me.btnClearReaderNow.BackColor = System.Drawing.Color.Gainsboro
        Me.btnClearReaderNow.Location = New System.Drawing.Point(9, 85)
        Me.btnClearReaderNow.Name = "btnClearReaderNow"
        Me.btnClearReaderNow.Size = New System.Drawing.Size(110, 27)
        Me.btnClearReaderNow.TabIndex = 7
        Me.btnClearReaderNow.Text = "&Erase Reader Now"
        Me.btnClearReaderNow.UseVisualStyleBackColor = False
        '
        'btnViewLog
        '
        Me.btnViewLog.BackColor = System.Drawing.Color.Gainsboro
        Me.btnViewLog.Location = New System.Drawing.Point(9, 52)
        Me.btnViewLog.Name = "btnViewLog"
        Me.btnViewLog.Size = New System.Drawing.Size(76, 27)
        Me.btnViewLog.TabIndex = 6
        Me.btnViewLog.Text = "&View Log"
        Me.btnViewLog.UseVisualStyleBackColor = False
        '
        'btnOpenLogFolder
        '
        Me.btnOpenLogFolder.BackColor = System.Drawing.Color.Gainsboro
        Me.btnOpenLogFolder.Location = New System.Drawing.Point(9, 19)
        Me.btnOpenLogFolder.Name = "btnOpenLogFolder"
        Me.btnOpenLogFolder.Size = New System.Drawing.Size(76, 27)
        Me.btnOpenLogFolder.TabIndex = 5
        Me.btnOpenLogFolder.Text = "Open &Folder"
        Me.btnOpenLogFolder.UseVisualStyleBackColor = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.chkZoomTool)
        Me.GroupBox2.Controls.Add(Me.btnBrowse)
        Me.GroupBox2.Controls.Add(Me.txtSaveFolder)
        Me.GroupBox2.Controls.Add(Me.cmbTemperatureScale)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.chkPQI)
        Me.GroupBox2.Location = New System.Drawing.Point(47, 46)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(481, 105)
        Me.GroupBox2.TabIndex = 9
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "User Preferences"
        '
        'chkZoomTool
        '
        Me.chkZoomTool.AutoSize = True
        Me.chkZoomTool.Checked = Settings.Default.sZoomTool
        Me.chkZoomTool.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Settings.Default, "sZoomTool", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.chkZoomTool.Location = New System.Drawing.Point(251, 49)
        Me.chkZoomTool.Name = "chkZoomTool"
        Me.chkZoomTool.Size = New System.Drawing.Size(129, 17)
        Me.chkZoomTool.TabIndex = 9
        Me.chkZoomTool.Text = "WeldaRio Zoom Tool"
        Me.chkZoomTool.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkZoomTool.UseVisualStyleBackColor = True
        '
        'btnBrowse
        '
        Me.btnBrowse.BackColor = System.Drawing.Color.Gainsboro
        Me.btnBrowse.Location = New System.Drawing.Point(418, 76)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(57, 20)
        Me.btnBrowse.TabIndex = 4
        Me.btnBrowse.Text = "&Browse"
        Me.btnBrowse.UseVisualStyleBackColor = False
        '
        'txtSaveFolder
        '
        Me.txtSaveFolder.Location = New System.Drawing.Point(76, 76)
        Me.txtSaveFolder.Name = "txtSaveFolder"
        Me.txtSaveFolder.Size = New System.Drawing.Size(336, 20)
        Me.txtSaveFolder.TabIndex = 3
        Me.txtSaveFolder.Text = Settings.Default.sSavePath
        '
        'cmbTemperatureScale
        '
        Me.cmbTemperatureScale.DataBindings.Add(New System.Windows.Forms.Binding("Text", Settings.Default, "sTemperatureScale", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.cmbTemperatureScale.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTemperatureScale.FormattingEnabled = True
        Me.cmbTemperatureScale.Items.AddRange(New Object() {"Celsius", "Fahrenheit"})
        Me.cmbTemperatureScale.Location = New System.Drawing.Point(109, 20)
        Me.cmbTemperatureScale.Name = "cmbTemperatureScale"
        Me.cmbTemperatureScale.Size = New System.Drawing.Size(101, 21)
        Me.cmbTemperatureScale.TabIndex = 1
        Me.cmbTemperatureScale.Text = Settings.Default.sTemperatureScale
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 23)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(97, 13)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Temperature Scale"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 79)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(64, 13)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Save Folder"
        '
        'chkPQI
        '
        Me.chkPQI.AutoSize = True
        Me.chkPQI.Checked = Settings.Default.sPQI
        Me.chkPQI.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Settings.Default, "sPQI", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.chkPQI.Location = New System.Drawing.Point(9, 49)
        Me.chkPQI.Name = "chkPQI"
        Me.chkPQI.Size = New System.Drawing.Size(192, 17)
        Me.chkPQI.TabIndex = 2
        Me.chkPQI.Text = "WeldaRio Quality Indicator (PQI %)"
        Me.chkPQI.UseVisualStyleBackColor = True
        '
        'DraleRio
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(578, 646)
        Me.Controls.Add(Me.TabControl1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(586, 680)
        Me.MinimumSize = New System.Drawing.Size(586, 680)
        Me.Name = "DraleRio"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "WeldaRio Ultra Software"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents AxHIDagentX1 As AxHIDagentXControl1.AxHIDagentX
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnBrowse As System.Windows.Forms.Button
    Friend WithEvents txtSaveFolder As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents chkPQI As System.Windows.Forms.CheckBox
    Friend WithEvents cmbTemperatureScale As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents btnViewLog As System.Windows.Forms.Button
    Friend WithEvents btnOpenLogFolder As System.Windows.Forms.Button
    Friend WithEvents btnUnReceive As System.Windows.Forms.Button
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents chkClearReader As System.Windows.Forms.CheckBox
    Friend WithEvents btnReceive As System.Windows.Forms.Button
    Friend WithEvents cmbRecvTimeZone As System.Windows.Forms.ComboBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lstReceived As System.Windows.Forms.ListView
    Friend WithEvents iStatus As System.Windows.Forms.ColumnHeader
    Friend WithEvents SerialNumber As System.Windows.Forms.ColumnHeader
    Friend WithEvents ReceiptDate As System.Windows.Forms.ColumnHeader
    Friend WithEvents chkAll As System.Windows.Forms.CheckBox
    Friend WithEvents ProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents btnFinish As System.Windows.Forms.Button
    Friend WithEvents txtRecvTime As System.Windows.Forms.TextBox
    Friend WithEvents lblRecvTime As System.Windows.Forms.Label
    Friend WithEvents lblRecvTimeZone As System.Windows.Forms.Label
    Friend WithEvents txtRecvDate As System.Windows.Forms.TextBox
    Friend WithEvents lblRecvDate As System.Windows.Forms.Label
    Friend WithEvents txtRecvDestination As System.Windows.Forms.TextBox
    Friend WithEvents lblrecvdestination As System.Windows.Forms.Label
    Friend WithEvents lstRead As System.Windows.Forms.ListView
    Friend WithEvents iStatusRead As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label As System.Windows.Forms.ColumnHeader
    Friend WithEvents DownloadLabelsLabel As System.Windows.Forms.Label
    Friend WithEvents AddressEtc As System.Windows.Forms.Label
    Friend WithEvents ReaderAndSoftwareVersionLabel As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents DownloadTabHelpButton As System.Windows.Forms.Button
    Friend WithEvents btnClearReaderNow As System.Windows.Forms.Button
    Friend WithEvents SetttingsTabHelpButton As System.Windows.Forms.Button
    Friend WithEvents chkZoomTool As System.Windows.Forms.CheckBox
    Friend WithEvents ReaderGroupBox As System.Windows.Forms.GroupBox

    Friend WithEvents FolderBrowserDialog1 As New System.Windows.Forms.FolderBrowserDialog
    Public WithEvents HIDagent As AxHIDagentXControl1.AxHIDagentX
End Class
