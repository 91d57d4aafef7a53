<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fmAP104
    Inherits System.Windows.Forms.Form

    'Form 覆寫 Dispose 以清除元件清單。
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

    '為 Windows Form 設計工具的必要項
    Private components As System.ComponentModel.IContainer

    '注意: 以下為 Windows Form 設計工具所需的程序
    '可以使用 Windows Form 設計工具進行修改。
    '請不要使用程式碼編輯器進行修改。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fmAP104))
        Me.pnlBottom = New System.Windows.Forms.Panel()
        Me.lblMsg = New System.Windows.Forms.Label()
        Me.lblMode = New System.Windows.Forms.Label()
        Me.cmdExit = New System.Windows.Forms.Button()
        Me.pnlTop = New System.Windows.Forms.Panel()
        Me.lblDate = New System.Windows.Forms.Label()
        Me.lblProgID = New System.Windows.Forms.Label()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.pnlMain = New System.Windows.Forms.Panel()
        Me.tabPage = New C1.Win.C1Command.C1DockingTab()
        Me.pag1 = New C1.Win.C1Command.C1DockingTabPage()
        Me.pnlCmd = New System.Windows.Forms.Panel()
        Me.cmdEXEC = New System.Windows.Forms.Button()
        Me.cmdGenStoreFile = New System.Windows.Forms.Button()
        Me.cmdGenStoreMenu = New System.Windows.Forms.Button()
        Me.cmdLoadMenu = New System.Windows.Forms.Button()
        Me.cmdLoadDDMenu = New System.Windows.Forms.Button()
        Me.cmdGenDDMenu = New System.Windows.Forms.Button()
        Me.cmdSaveMenu = New System.Windows.Forms.Button()
        Me.cmdLoadFile = New System.Windows.Forms.Button()
        Me.grp1 = New System.Windows.Forms.GroupBox()
        Me.cmdSelectFile = New System.Windows.Forms.Button()
        Me.txtDir = New System.Windows.Forms.TextBox()
        Me.lblDir = New System.Windows.Forms.Label()
        Me.fgList = New C1.Win.C1FlexGrid.Classic.C1FlexGridClassic()
        Me.pag2 = New C1.Win.C1Command.C1DockingTabPage()
        Me.cmdDDMenuDownload = New System.Windows.Forms.Button()
        Me.cmdDDMenuUpload = New System.Windows.Forms.Button()
        Me.chkLocalEncoding = New System.Windows.Forms.CheckBox()
        Me.C1SizerLight1 = New C1.Win.C1Sizer.C1SizerLight(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.pnlBottom.SuspendLayout()
        Me.pnlTop.SuspendLayout()
        Me.pnlMain.SuspendLayout()
        CType(Me.tabPage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabPage.SuspendLayout()
        Me.pag1.SuspendLayout()
        Me.pnlCmd.SuspendLayout()
        Me.grp1.SuspendLayout()
        CType(Me.fgList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pag2.SuspendLayout()
        CType(Me.C1SizerLight1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlBottom
        '
        Me.pnlBottom.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.pnlBottom.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlBottom.Controls.Add(Me.lblMsg)
        Me.pnlBottom.Controls.Add(Me.lblMode)
        Me.pnlBottom.Controls.Add(Me.cmdExit)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 541)
        Me.pnlBottom.Margin = New System.Windows.Forms.Padding(4)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(792, 41)
        Me.pnlBottom.TabIndex = 1
        '
        'lblMsg
        '
        Me.lblMsg.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblMsg.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblMsg.Font = New System.Drawing.Font("新細明體", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.lblMsg.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMsg.Location = New System.Drawing.Point(200, 3)
        Me.lblMsg.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblMsg.Name = "lblMsg"
        Me.lblMsg.Size = New System.Drawing.Size(400, 35)
        Me.lblMsg.TabIndex = 12
        Me.lblMsg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblMode
        '
        Me.lblMode.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.lblMode.Font = New System.Drawing.Font("新細明體", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMode.Location = New System.Drawing.Point(9, 9)
        Me.lblMode.Name = "lblMode"
        Me.lblMode.Size = New System.Drawing.Size(146, 26)
        Me.lblMode.TabIndex = 11
        Me.lblMode.Text = "lblMode"
        Me.lblMode.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmdExit
        '
        Me.cmdExit.Location = New System.Drawing.Point(680, 1)
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.Size = New System.Drawing.Size(108, 35)
        Me.cmdExit.TabIndex = 10
        Me.cmdExit.Text = "結束"
        Me.cmdExit.UseVisualStyleBackColor = True
        '
        'pnlTop
        '
        Me.pnlTop.BackColor = System.Drawing.Color.FromArgb(CType(CType(239, Byte), Integer), CType(CType(246, Byte), Integer), CType(CType(253, Byte), Integer))
        Me.pnlTop.Controls.Add(Me.lblDate)
        Me.pnlTop.Controls.Add(Me.lblProgID)
        Me.pnlTop.Controls.Add(Me.lblTitle)
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Margin = New System.Windows.Forms.Padding(4)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(792, 40)
        Me.pnlTop.TabIndex = 2
        '
        'lblDate
        '
        Me.lblDate.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.lblDate.Font = New System.Drawing.Font("Times New Roman", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDate.Location = New System.Drawing.Point(643, 6)
        Me.lblDate.Name = "lblDate"
        Me.lblDate.Size = New System.Drawing.Size(146, 26)
        Me.lblDate.TabIndex = 2
        Me.lblDate.Text = "2014-09-11"
        Me.lblDate.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblProgID
        '
        Me.lblProgID.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.lblProgID.Font = New System.Drawing.Font("Times New Roman", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProgID.Location = New System.Drawing.Point(12, 9)
        Me.lblProgID.Name = "lblProgID"
        Me.lblProgID.Size = New System.Drawing.Size(99, 26)
        Me.lblProgID.TabIndex = 1
        Me.lblProgID.Text = "AP104"
        Me.lblProgID.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblTitle
        '
        Me.lblTitle.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblTitle.Font = New System.Drawing.Font("新細明體", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.lblTitle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTitle.Location = New System.Drawing.Point(250, 1)
        Me.lblTitle.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(305, 35)
        Me.lblTitle.TabIndex = 0
        Me.lblTitle.Text = "基本資料載入/轉出作業"
        Me.lblTitle.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnlMain
        '
        Me.pnlMain.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.pnlMain.Controls.Add(Me.tabPage)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMain.Location = New System.Drawing.Point(0, 40)
        Me.pnlMain.Margin = New System.Windows.Forms.Padding(4)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(792, 542)
        Me.pnlMain.TabIndex = 3
        '
        'tabPage
        '
        Me.tabPage.Controls.Add(Me.pag1)
        Me.tabPage.Controls.Add(Me.pag2)
        Me.tabPage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabPage.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tabPage.Location = New System.Drawing.Point(0, 0)
        Me.tabPage.Name = "tabPage"
        Me.tabPage.Size = New System.Drawing.Size(792, 542)
        Me.tabPage.TabIndex = 1
        Me.tabPage.TabStyle = CType(4, C1.Win.C1Command.TabStyleEnum)
        Me.tabPage.VisualStyleBase = CType(11, C1.Win.C1Command.VisualStyle)
        '
        'pag1
        '
        Me.pag1.Controls.Add(Me.pnlCmd)
        Me.pag1.Controls.Add(Me.grp1)
        Me.pag1.Controls.Add(Me.fgList)
        Me.pag1.Location = New System.Drawing.Point(1, 34)
        Me.pag1.Name = "pag1"
        Me.pag1.Size = New System.Drawing.Size(790, 507)
        Me.pag1.TabIndex = 0
        Me.pag1.Text = "第1页"
        '
        'pnlCmd
        '
        Me.pnlCmd.Controls.Add(Me.cmdEXEC)
        Me.pnlCmd.Controls.Add(Me.cmdGenStoreFile)
        Me.pnlCmd.Controls.Add(Me.cmdGenStoreMenu)
        Me.pnlCmd.Controls.Add(Me.cmdLoadMenu)
        Me.pnlCmd.Controls.Add(Me.cmdLoadDDMenu)
        Me.pnlCmd.Controls.Add(Me.cmdGenDDMenu)
        Me.pnlCmd.Controls.Add(Me.cmdSaveMenu)
        Me.pnlCmd.Controls.Add(Me.cmdLoadFile)
        Me.pnlCmd.Location = New System.Drawing.Point(656, 28)
        Me.pnlCmd.Name = "pnlCmd"
        Me.pnlCmd.Size = New System.Drawing.Size(108, 421)
        Me.pnlCmd.TabIndex = 23
        '
        'cmdEXEC
        '
        Me.cmdEXEC.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdEXEC.Location = New System.Drawing.Point(3, 370)
        Me.cmdEXEC.Name = "cmdEXEC"
        Me.cmdEXEC.Size = New System.Drawing.Size(100, 46)
        Me.cmdEXEC.TabIndex = 29
        Me.cmdEXEC.Text = "執行載入"
        Me.cmdEXEC.UseVisualStyleBackColor = True
        '
        'cmdGenStoreFile
        '
        Me.cmdGenStoreFile.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdGenStoreFile.Location = New System.Drawing.Point(4, 324)
        Me.cmdGenStoreFile.Name = "cmdGenStoreFile"
        Me.cmdGenStoreFile.Size = New System.Drawing.Size(100, 46)
        Me.cmdGenStoreFile.TabIndex = 28
        Me.cmdGenStoreFile.Text = "資料轉出"
        Me.cmdGenStoreFile.UseVisualStyleBackColor = True
        '
        'cmdGenStoreMenu
        '
        Me.cmdGenStoreMenu.Font = New System.Drawing.Font("新細明體", 11.0!)
        Me.cmdGenStoreMenu.Location = New System.Drawing.Point(4, 233)
        Me.cmdGenStoreMenu.Name = "cmdGenStoreMenu"
        Me.cmdGenStoreMenu.Size = New System.Drawing.Size(100, 46)
        Me.cmdGenStoreMenu.TabIndex = 27
        Me.cmdGenStoreMenu.Text = "轉出更新檔"
        Me.cmdGenStoreMenu.UseVisualStyleBackColor = True
        Me.cmdGenStoreMenu.Visible = False
        '
        'cmdLoadMenu
        '
        Me.cmdLoadMenu.Font = New System.Drawing.Font("新細明體", 12.0!)
        Me.cmdLoadMenu.Location = New System.Drawing.Point(4, 3)
        Me.cmdLoadMenu.Name = "cmdLoadMenu"
        Me.cmdLoadMenu.Size = New System.Drawing.Size(100, 46)
        Me.cmdLoadMenu.TabIndex = 22
        Me.cmdLoadMenu.Text = "只載入共用資料"
        Me.cmdLoadMenu.UseVisualStyleBackColor = True
        '
        'cmdLoadDDMenu
        '
        Me.cmdLoadDDMenu.Font = New System.Drawing.Font("新細明體", 11.0!)
        Me.cmdLoadDDMenu.Location = New System.Drawing.Point(4, 187)
        Me.cmdLoadDDMenu.Name = "cmdLoadDDMenu"
        Me.cmdLoadDDMenu.Size = New System.Drawing.Size(100, 46)
        Me.cmdLoadDDMenu.TabIndex = 26
        Me.cmdLoadDDMenu.Text = "載入DD/SS檔"
        Me.cmdLoadDDMenu.UseVisualStyleBackColor = True
        '
        'cmdGenDDMenu
        '
        Me.cmdGenDDMenu.Font = New System.Drawing.Font("新細明體", 11.0!)
        Me.cmdGenDDMenu.Location = New System.Drawing.Point(4, 141)
        Me.cmdGenDDMenu.Name = "cmdGenDDMenu"
        Me.cmdGenDDMenu.Size = New System.Drawing.Size(100, 46)
        Me.cmdGenDDMenu.TabIndex = 25
        Me.cmdGenDDMenu.Text = "轉出DDMenu"
        Me.cmdGenDDMenu.UseVisualStyleBackColor = True
        '
        'cmdSaveMenu
        '
        Me.cmdSaveMenu.Font = New System.Drawing.Font("Arial", 12.0!)
        Me.cmdSaveMenu.Location = New System.Drawing.Point(4, 95)
        Me.cmdSaveMenu.Name = "cmdSaveMenu"
        Me.cmdSaveMenu.Size = New System.Drawing.Size(100, 46)
        Me.cmdSaveMenu.TabIndex = 24
        Me.cmdSaveMenu.Text = "只轉出共用資料"
        Me.cmdSaveMenu.UseVisualStyleBackColor = True
        '
        'cmdLoadFile
        '
        Me.cmdLoadFile.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdLoadFile.Location = New System.Drawing.Point(4, 49)
        Me.cmdLoadFile.Name = "cmdLoadFile"
        Me.cmdLoadFile.Size = New System.Drawing.Size(100, 46)
        Me.cmdLoadFile.TabIndex = 23
        Me.cmdLoadFile.Text = "單檔載入"
        Me.cmdLoadFile.UseVisualStyleBackColor = True
        '
        'grp1
        '
        Me.grp1.Controls.Add(Me.cmdSelectFile)
        Me.grp1.Controls.Add(Me.txtDir)
        Me.grp1.Controls.Add(Me.lblDir)
        Me.grp1.Location = New System.Drawing.Point(11, 16)
        Me.grp1.Name = "grp1"
        Me.grp1.Size = New System.Drawing.Size(607, 75)
        Me.grp1.TabIndex = 21
        Me.grp1.TabStop = False
        Me.grp1.Text = "選取資料轉出或轉入路徑:"
        '
        'cmdSelectFile
        '
        Me.cmdSelectFile.Location = New System.Drawing.Point(530, 41)
        Me.cmdSelectFile.Name = "cmdSelectFile"
        Me.cmdSelectFile.Size = New System.Drawing.Size(43, 28)
        Me.cmdSelectFile.TabIndex = 2
        Me.cmdSelectFile.Text = "..."
        Me.cmdSelectFile.UseVisualStyleBackColor = True
        '
        'txtDir
        '
        Me.txtDir.Location = New System.Drawing.Point(147, 37)
        Me.txtDir.Name = "txtDir"
        Me.txtDir.Size = New System.Drawing.Size(377, 29)
        Me.txtDir.TabIndex = 1
        '
        'lblDir
        '
        Me.lblDir.Location = New System.Drawing.Point(18, 37)
        Me.lblDir.Name = "lblDir"
        Me.lblDir.Size = New System.Drawing.Size(123, 28)
        Me.lblDir.TabIndex = 0
        Me.lblDir.Text = "資料目錄 :"
        Me.lblDir.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'fgList
        '
        Me.fgList.ColumnInfo = "10,0,0,0,0,130,Columns:"
        Me.fgList.ExtendLastCol = True
        Me.fgList.FixedCols = 0
        Me.fgList.Font = New System.Drawing.Font("新細明體", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.fgList.GridColorFixed = System.Drawing.SystemColors.ControlDark
        Me.fgList.Location = New System.Drawing.Point(12, 97)
        Me.fgList.Name = "fgList"
        Me.fgList.NodeClosedPicture = Nothing
        Me.fgList.NodeOpenPicture = Nothing
        Me.fgList.OutlineCol = -1
        Me.fgList.RowHeightMin = 25
        Me.fgList.SelectionMode = C1.Win.C1FlexGrid.Classic.SelModeSettings.flexSelectionListBox
        Me.fgList.Size = New System.Drawing.Size(607, 352)
        Me.fgList.StyleInfo = resources.GetString("fgList.StyleInfo")
        Me.fgList.TabIndex = 20
        Me.fgList.TreeColor = System.Drawing.Color.DarkGray
        Me.fgList.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'pag2
        '
        Me.pag2.Controls.Add(Me.cmdDDMenuDownload)
        Me.pag2.Controls.Add(Me.cmdDDMenuUpload)
        Me.pag2.Controls.Add(Me.chkLocalEncoding)
        Me.pag2.Location = New System.Drawing.Point(1, 34)
        Me.pag2.Name = "pag2"
        Me.pag2.Size = New System.Drawing.Size(790, 507)
        Me.pag2.TabIndex = 1
        Me.pag2.Text = "第2页"
        '
        'cmdDDMenuDownload
        '
        Me.cmdDDMenuDownload.Font = New System.Drawing.Font("新細明體", 11.0!)
        Me.cmdDDMenuDownload.Location = New System.Drawing.Point(412, 109)
        Me.cmdDDMenuDownload.Name = "cmdDDMenuDownload"
        Me.cmdDDMenuDownload.Size = New System.Drawing.Size(198, 46)
        Me.cmdDDMenuDownload.TabIndex = 27
        Me.cmdDDMenuDownload.Text = "下載雲備份資料(更新)"
        Me.cmdDDMenuDownload.UseVisualStyleBackColor = True
        '
        'cmdDDMenuUpload
        '
        Me.cmdDDMenuUpload.Font = New System.Drawing.Font("新細明體", 11.0!)
        Me.cmdDDMenuUpload.Location = New System.Drawing.Point(78, 109)
        Me.cmdDDMenuUpload.Name = "cmdDDMenuUpload"
        Me.cmdDDMenuUpload.Size = New System.Drawing.Size(198, 46)
        Me.cmdDDMenuUpload.TabIndex = 26
        Me.cmdDDMenuUpload.Text = "上傳基本資料(DDMenu)"
        Me.cmdDDMenuUpload.UseVisualStyleBackColor = True
        '
        'chkLocalEncoding
        '
        Me.chkLocalEncoding.AutoSize = True
        Me.chkLocalEncoding.Location = New System.Drawing.Point(24, 25)
        Me.chkLocalEncoding.Name = "chkLocalEncoding"
        Me.chkLocalEncoding.Size = New System.Drawing.Size(209, 26)
        Me.chkLocalEncoding.TabIndex = 0
        Me.chkLocalEncoding.Text = "轉入時使用本地編碼"
        Me.chkLocalEncoding.UseVisualStyleBackColor = True
        Me.chkLocalEncoding.Visible = False
        '
        'C1SizerLight1
        '
        Me.C1SizerLight1.Enabled = False
        Me.C1SizerLight1.ResizeFonts = False
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'fmAP104
        '
        Me.C1SizerLight1.SetAutoResize(Me, False)
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(792, 582)
        Me.Controls.Add(Me.pnlBottom)
        Me.Controls.Add(Me.pnlMain)
        Me.Controls.Add(Me.pnlTop)
        Me.Font = New System.Drawing.Font("新細明體", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MinimizeBox = False
        Me.Name = "fmAP104"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "fmMain"
        Me.pnlBottom.ResumeLayout(False)
        Me.pnlTop.ResumeLayout(False)
        Me.pnlMain.ResumeLayout(False)
        CType(Me.tabPage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabPage.ResumeLayout(False)
        Me.pag1.ResumeLayout(False)
        Me.pnlCmd.ResumeLayout(False)
        Me.grp1.ResumeLayout(False)
        Me.grp1.PerformLayout()
        CType(Me.fgList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pag2.ResumeLayout(False)
        Me.pag2.PerformLayout()
        CType(Me.C1SizerLight1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents C1SizerLight1 As C1.Win.C1Sizer.C1SizerLight
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents cmdExit As System.Windows.Forms.Button
    Friend WithEvents lblMode As System.Windows.Forms.Label
    Friend WithEvents lblDate As System.Windows.Forms.Label
    Friend WithEvents lblProgID As System.Windows.Forms.Label
    Friend WithEvents lblMsg As System.Windows.Forms.Label
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents fgList As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic
    Friend WithEvents grp1 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdSelectFile As System.Windows.Forms.Button
    Friend WithEvents txtDir As System.Windows.Forms.TextBox
    Friend WithEvents lblDir As System.Windows.Forms.Label
    Friend WithEvents pnlCmd As System.Windows.Forms.Panel
    Friend WithEvents cmdGenStoreMenu As System.Windows.Forms.Button
    Friend WithEvents cmdLoadDDMenu As System.Windows.Forms.Button
    Friend WithEvents cmdGenDDMenu As System.Windows.Forms.Button
    Friend WithEvents cmdSaveMenu As System.Windows.Forms.Button
    Friend WithEvents cmdLoadFile As System.Windows.Forms.Button
    Friend WithEvents cmdLoadMenu As System.Windows.Forms.Button
    Friend WithEvents cmdEXEC As System.Windows.Forms.Button
    Friend WithEvents cmdGenStoreFile As System.Windows.Forms.Button
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents chkLocalEncoding As System.Windows.Forms.CheckBox
    Friend WithEvents tabPage As C1.Win.C1Command.C1DockingTab
    Friend WithEvents pag1 As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents pag2 As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents cmdDDMenuDownload As System.Windows.Forms.Button
    Friend WithEvents cmdDDMenuUpload As System.Windows.Forms.Button
End Class
