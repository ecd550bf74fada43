<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UC1
    Inherits System.Windows.Forms.UserControl

#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        Try
            If Disposing Then
                If Not components Is Nothing Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(Disposing)
        End Try
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UC1))
        Me.tabControl1 = New C1.Win.C1Command.C1DockingTab()
        Me.TabPage1 = New C1.Win.C1Command.C1DockingTabPage()
        Me.lstFolderName = New C1.Win.C1List.C1List()
        Me.cmdChooseMultiFolder = New C1.Win.C1Input.C1Button()
        Me.cmdChooseSingleFolder = New C1.Win.C1Input.C1Button()
        Me.TabPage2 = New C1.Win.C1Command.C1DockingTabPage()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.cmdPlay = New C1.Win.C1Input.C1Button()
        Me.cmdFind = New C1.Win.C1Input.C1Button()
        Me.txtWavFile = New System.Windows.Forms.TextBox()
        Me.chkPlaySound = New System.Windows.Forms.CheckBox()
        Me.txtEmailTo = New C1.Win.C1Input.C1TextBox()
        Me.cmdChooseTo = New C1.Win.C1Input.C1Button()
        Me.chkdisplayNotification = New System.Windows.Forms.CheckBox()
        Me.chkSendEmailTo = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cmdfilters = New C1.Win.C1Input.C1Button()
        Me.lblFilters = New C1.Win.C1SuperTooltip.C1SuperLabel()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.lblRefreshFrequencyUnits = New C1.Win.C1SuperTooltip.C1SuperLabel()
        Me.txtRefreshFrequency = New C1.Win.C1Input.C1NumericEdit()
        Me.lblRefreshFrequency = New C1.Win.C1SuperTooltip.C1SuperLabel()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        CType(Me.tabControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.lstFolderName, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.txtEmailTo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.txtRefreshFrequency, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tabControl1
        '
        Me.tabControl1.Controls.Add(Me.TabPage1)
        Me.tabControl1.Controls.Add(Me.TabPage2)
        Me.tabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabControl1.Location = New System.Drawing.Point(0, 0)
        Me.tabControl1.Name = "tabControl1"
        Me.tabControl1.SelectedIndex = 2
        Me.tabControl1.Size = New System.Drawing.Size(480, 400)
        Me.tabControl1.TabIndex = 4
        Me.tabControl1.TabsSpacing = 5
        Me.tabControl1.TabStyle = C1.Win.C1Command.TabStyleEnum.ListStyleTabs
        Me.tabControl1.VisualStyle = C1.Win.C1Command.VisualStyle.ExplorerBarToolBar
        Me.tabControl1.VisualStyleBase = C1.Win.C1Command.VisualStyle.ExplorerBarToolBar
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.lstFolderName)
        Me.TabPage1.Controls.Add(Me.cmdChooseMultiFolder)
        Me.TabPage1.Controls.Add(Me.cmdChooseSingleFolder)
        Me.TabPage1.Location = New System.Drawing.Point(1, 24)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(478, 375)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "&Watched Folders"
        '
        'lstFolderName
        '
        Me.lstFolderName.AddItemSeparator = Global.Microsoft.VisualBasic.ChrW(59)
        Me.lstFolderName.AlternatingRows = True
        Me.lstFolderName.Caption = ""
        Me.lstFolderName.DataMode = C1.Win.C1List.DataModeEnum.AddItem
        Me.lstFolderName.DeadAreaBackColor = System.Drawing.SystemColors.ControlDark
        '
        '
        '
        Me.lstFolderName.Images.Add(CType(resources.GetObject("lstFolderName.Images"), System.Drawing.Image))
        Me.lstFolderName.Location = New System.Drawing.Point(13, 15)
        Me.lstFolderName.MatchEntryTimeout = CType(2000, Long)
        Me.lstFolderName.Name = "lstFolderName"
        '
        '
        '
        Me.lstFolderName.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.lstFolderName.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.lstFolderName.PreviewInfo.ZoomFactor = 75
        Me.lstFolderName.PrintInfo.PageSettings = CType(resources.GetObject("lstFolderName.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.lstFolderName.RowSubDividerColor = System.Drawing.Color.DarkGray
        Me.lstFolderName.ShowHeaderCheckBox = False
        Me.lstFolderName.Size = New System.Drawing.Size(447, 237)
        Me.lstFolderName.TabIndex = 4
        Me.lstFolderName.PropBag = resources.GetString("lstFolderName.PropBag")
        '
        'cmdChooseMultiFolder
        '
        Me.cmdChooseMultiFolder.Location = New System.Drawing.Point(324, 298)
        Me.cmdChooseMultiFolder.Name = "cmdChooseMultiFolder"
        Me.cmdChooseMultiFolder.Size = New System.Drawing.Size(136, 22)
        Me.cmdChooseMultiFolder.TabIndex = 3
        Me.cmdChooseMultiFolder.Text = "Choose Multi Folder..."
        Me.cmdChooseMultiFolder.UseVisualStyleBackColor = True
        '
        'cmdChooseSingleFolder
        '
        Me.cmdChooseSingleFolder.Location = New System.Drawing.Point(324, 267)
        Me.cmdChooseSingleFolder.Name = "cmdChooseSingleFolder"
        Me.cmdChooseSingleFolder.Size = New System.Drawing.Size(136, 22)
        Me.cmdChooseSingleFolder.TabIndex = 2
        Me.cmdChooseSingleFolder.Text = "Choose Folder..."
        Me.cmdChooseSingleFolder.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.GroupBox2)
        Me.TabPage2.Controls.Add(Me.GroupBox1)
        Me.TabPage2.Location = New System.Drawing.Point(1, 24)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(478, 375)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "&Settings and Actions"
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.GroupBox2.Controls.Add(Me.cmdPlay)
        Me.GroupBox2.Controls.Add(Me.cmdFind)
        Me.GroupBox2.Controls.Add(Me.txtWavFile)
        Me.GroupBox2.Controls.Add(Me.chkPlaySound)
        Me.GroupBox2.Controls.Add(Me.txtEmailTo)
        Me.GroupBox2.Controls.Add(Me.cmdChooseTo)
        Me.GroupBox2.Controls.Add(Me.chkdisplayNotification)
        Me.GroupBox2.Controls.Add(Me.chkSendEmailTo)
        Me.GroupBox2.ForeColor = System.Drawing.SystemColors.Highlight
        Me.GroupBox2.Location = New System.Drawing.Point(8, 160)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(456, 134)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Actions"
        '
        'cmdPlay
        '
        Me.cmdPlay.Image = My.Resources.Resources.Play1
        Me.cmdPlay.Location = New System.Drawing.Point(423, 106)
        Me.cmdPlay.Name = "cmdPlay"
        Me.cmdPlay.Size = New System.Drawing.Size(24, 22)
        Me.cmdPlay.TabIndex = 18
        Me.cmdPlay.UseVisualStyleBackColor = True
        Me.cmdPlay.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2010
        '
        'cmdFind
        '
        Me.cmdFind.Location = New System.Drawing.Point(349, 106)
        Me.cmdFind.Name = "cmdFind"
        Me.cmdFind.Size = New System.Drawing.Size(68, 22)
        Me.cmdFind.TabIndex = 17
        Me.cmdFind.Text = "&Find..."
        Me.cmdFind.UseVisualStyleBackColor = True
        Me.cmdFind.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2010
        '
        'txtWavFile
        '
        Me.txtWavFile.AcceptsReturn = True
        Me.txtWavFile.BackColor = System.Drawing.SystemColors.Window
        Me.txtWavFile.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtWavFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtWavFile.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtWavFile.Location = New System.Drawing.Point(255, 108)
        Me.txtWavFile.MaxLength = 0
        Me.txtWavFile.Name = "txtWavFile"
        Me.txtWavFile.ReadOnly = True
        Me.txtWavFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtWavFile.Size = New System.Drawing.Size(88, 20)
        Me.txtWavFile.TabIndex = 16
        Me.txtWavFile.Text = "Notify.wav"
        '
        'chkPlaySound
        '
        Me.chkPlaySound.AutoSize = True
        Me.chkPlaySound.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.chkPlaySound.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkPlaySound.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkPlaySound.ForeColor = System.Drawing.Color.Black
        Me.chkPlaySound.Location = New System.Drawing.Point(8, 109)
        Me.chkPlaySound.Name = "chkPlaySound"
        Me.chkPlaySound.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkPlaySound.Size = New System.Drawing.Size(199, 17)
        Me.chkPlaySound.TabIndex = 15
        Me.chkPlaySound.Text = "Play a sound when a reminder is due"
        Me.chkPlaySound.UseVisualStyleBackColor = False
        '
        'txtEmailTo
        '
        Me.txtEmailTo.BorderColor = System.Drawing.Color.FromArgb(CType(CType(177, Byte), Integer), CType(CType(187, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.txtEmailTo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtEmailTo.Location = New System.Drawing.Point(27, 56)
        Me.txtEmailTo.Name = "txtEmailTo"
        Me.txtEmailTo.Size = New System.Drawing.Size(397, 18)
        Me.txtEmailTo.TabIndex = 1
        Me.txtEmailTo.Tag = Nothing
        Me.txtEmailTo.TextDetached = True
        '
        'cmdChooseTo
        '
        Me.cmdChooseTo.Location = New System.Drawing.Point(120, 28)
        Me.cmdChooseTo.Name = "cmdChooseTo"
        Me.cmdChooseTo.Size = New System.Drawing.Size(70, 22)
        Me.cmdChooseTo.TabIndex = 0
        Me.cmdChooseTo.Text = "To..."
        Me.cmdChooseTo.UseVisualStyleBackColor = True
        '
        'chkdisplayNotification
        '
        Me.chkdisplayNotification.AutoSize = True
        Me.chkdisplayNotification.ForeColor = System.Drawing.Color.Black
        Me.chkdisplayNotification.Location = New System.Drawing.Point(8, 84)
        Me.chkdisplayNotification.Name = "chkdisplayNotification"
        Me.chkdisplayNotification.Size = New System.Drawing.Size(164, 17)
        Me.chkdisplayNotification.TabIndex = 2
        Me.chkdisplayNotification.Text = "Display a desktop notification"
        Me.chkdisplayNotification.UseVisualStyleBackColor = True
        '
        'chkSendEmailTo
        '
        Me.chkSendEmailTo.AutoSize = True
        Me.chkSendEmailTo.ForeColor = System.Drawing.Color.Black
        Me.chkSendEmailTo.Location = New System.Drawing.Point(9, 30)
        Me.chkSendEmailTo.Name = "chkSendEmailTo"
        Me.chkSendEmailTo.Size = New System.Drawing.Size(93, 17)
        Me.chkSendEmailTo.TabIndex = 0
        Me.chkSendEmailTo.Text = "Send an email"
        Me.chkSendEmailTo.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.GroupBox1.Controls.Add(Me.cmdfilters)
        Me.GroupBox1.Controls.Add(Me.lblFilters)
        Me.GroupBox1.Controls.Add(Me.GroupBox3)
        Me.GroupBox1.ForeColor = System.Drawing.SystemColors.Highlight
        Me.GroupBox1.Location = New System.Drawing.Point(8, 10)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(456, 134)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Settings"
        '
        'cmdfilters
        '
        Me.cmdfilters.Location = New System.Drawing.Point(201, 19)
        Me.cmdfilters.Name = "cmdfilters"
        Me.cmdfilters.Size = New System.Drawing.Size(95, 22)
        Me.cmdfilters.TabIndex = 0
        Me.cmdfilters.Text = "Filters..."
        Me.cmdfilters.UseVisualStyleBackColor = True
        '
        'lblFilters
        '
        Me.lblFilters.ForeColor = System.Drawing.Color.Black
        Me.lblFilters.Location = New System.Drawing.Point(20, 22)
        Me.lblFilters.Name = "lblFilters"
        Me.lblFilters.Size = New System.Drawing.Size(175, 21)
        Me.lblFilters.TabIndex = 2
        Me.lblFilters.Text = "Choose when to perform an &action:"
        Me.lblFilters.UseMnemonic = True
        '
        'GroupBox3
        '
        Me.GroupBox3.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.GroupBox3.Controls.Add(Me.lblRefreshFrequencyUnits)
        Me.GroupBox3.Controls.Add(Me.txtRefreshFrequency)
        Me.GroupBox3.Controls.Add(Me.lblRefreshFrequency)
        Me.GroupBox3.Location = New System.Drawing.Point(21, 50)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(275, 67)
        Me.GroupBox3.TabIndex = 1
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Refresh Frequency"
        '
        'lblRefreshFrequencyUnits
        '
        Me.lblRefreshFrequencyUnits.ForeColor = System.Drawing.Color.Black
        Me.lblRefreshFrequencyUnits.Location = New System.Drawing.Point(180, 28)
        Me.lblRefreshFrequencyUnits.Name = "lblRefreshFrequencyUnits"
        Me.lblRefreshFrequencyUnits.Size = New System.Drawing.Size(79, 17)
        Me.lblRefreshFrequencyUnits.TabIndex = 1
        Me.lblRefreshFrequencyUnits.Text = "minutes"
        Me.lblRefreshFrequencyUnits.UseMnemonic = True
        '
        'txtRefreshFrequency
        '
        Me.txtRefreshFrequency.BackColor = System.Drawing.Color.White
        Me.txtRefreshFrequency.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        '
        '
        '
        Me.txtRefreshFrequency.Calculator.BackColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtRefreshFrequency.Calculator.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
        Me.txtRefreshFrequency.Calculator.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2010
        Me.txtRefreshFrequency.Location = New System.Drawing.Point(121, 28)
        Me.txtRefreshFrequency.Name = "txtRefreshFrequency"
        Me.txtRefreshFrequency.Size = New System.Drawing.Size(53, 18)
        Me.txtRefreshFrequency.TabIndex = 0
        Me.txtRefreshFrequency.Tag = Nothing
        Me.txtRefreshFrequency.VisibleButtons = C1.Win.C1Input.DropDownControlButtonFlags.DropDown
        Me.txtRefreshFrequency.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2010
        '
        'lblRefreshFrequency
        '
        Me.lblRefreshFrequency.ForeColor = System.Drawing.Color.Black
        Me.lblRefreshFrequency.Location = New System.Drawing.Point(7, 28)
        Me.lblRefreshFrequency.Name = "lblRefreshFrequency"
        Me.lblRefreshFrequency.Size = New System.Drawing.Size(113, 19)
        Me.lblRefreshFrequency.TabIndex = 0
        Me.lblRefreshFrequency.Text = "Check folder(s) every"
        Me.lblRefreshFrequency.UseMnemonic = True
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'UC1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoSize = True
        Me.Controls.Add(Me.tabControl1)
        Me.Name = "UC1"
        Me.Size = New System.Drawing.Size(480, 400)
        CType(Me.tabControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        CType(Me.lstFolderName, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.txtEmailTo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        CType(Me.txtRefreshFrequency, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tabControl1 As C1.Win.C1Command.C1DockingTab
    Friend WithEvents TabPage1 As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents TabPage2 As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents cmdChooseSingleFolder As C1.Win.C1Input.C1Button
    Friend WithEvents cmdChooseMultiFolder As C1.Win.C1Input.C1Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdfilters As C1.Win.C1Input.C1Button
    Friend WithEvents lblFilters As C1.Win.C1SuperTooltip.C1SuperLabel
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents lblRefreshFrequency As C1.Win.C1SuperTooltip.C1SuperLabel
    Friend WithEvents chkSendEmailTo As System.Windows.Forms.CheckBox
    Friend WithEvents lblRefreshFrequencyUnits As C1.Win.C1SuperTooltip.C1SuperLabel
    Friend WithEvents txtRefreshFrequency As C1.Win.C1Input.C1NumericEdit
    Friend WithEvents txtEmailTo As C1.Win.C1Input.C1TextBox
    Friend WithEvents cmdChooseTo As C1.Win.C1Input.C1Button
    Friend WithEvents chkdisplayNotification As System.Windows.Forms.CheckBox
    Friend WithEvents lstFolderName As C1.Win.C1List.C1List
    Friend WithEvents cmdPlay As C1.Win.C1Input.C1Button
    Friend WithEvents cmdFind As C1.Win.C1Input.C1Button
    Friend WithEvents txtWavFile As System.Windows.Forms.TextBox
    Public WithEvents chkPlaySound As System.Windows.Forms.CheckBox
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog

#End Region
End Class
