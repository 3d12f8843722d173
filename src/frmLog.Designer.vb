Partial Public Class frmLog
    Inherits System.Windows.Forms.Form

#Region " Windows フォーム デザイナで生成されたコード "

    '重要: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'このプロシージャは、Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使用して変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLog))
        Me.lvwHistory = New System.Windows.Forms.ListView()
        Me.mnuList = New System.Windows.Forms.ContextMenu()
        Me.mniDeleteList = New System.Windows.Forms.MenuItem()
        Me.mniChangePasswordList = New System.Windows.Forms.MenuItem()
        Me.ilsHistory = New System.Windows.Forms.ImageList(Me.components)
        Me.tvwHistory = New System.Windows.Forms.TreeView()
        Me.mnuTree = New System.Windows.Forms.ContextMenu()
        Me.mniDeleteTree = New System.Windows.Forms.MenuItem()
        Me.mniChangePasswordTree = New System.Windows.Forms.MenuItem()
        Me.pnlLeft = New System.Windows.Forms.Panel()
        Me.pnlCondition = New System.Windows.Forms.Panel()
        Me.grpBase = New System.Windows.Forms.GroupBox()
        Me.rdbType = New System.Windows.Forms.RadioButton()
        Me.rdbDate = New System.Windows.Forms.RadioButton()
        Me.chkSerialNo = New System.Windows.Forms.CheckBox()
        Me.chkStationID = New System.Windows.Forms.CheckBox()
        Me.chkUserID = New System.Windows.Forms.CheckBox()
        Me.pnlRight = New System.Windows.Forms.Panel()
        Me.lvwPrintTest = New System.Windows.Forms.ListView()
        Me.chdSno = New System.Windows.Forms.ColumnHeader()
        Me.chdSID = New System.Windows.Forms.ColumnHeader()
        Me.chdUID = New System.Windows.Forms.ColumnHeader()
        Me.chdMdl = New System.Windows.Forms.ColumnHeader()
        Me.chdDt = New System.Windows.Forms.ColumnHeader()
        Me.chdJdg = New System.Windows.Forms.ColumnHeader()
        Me.chdBumpItem = New System.Windows.Forms.ColumnHeader()
        Me.chdBumpCh1 = New System.Windows.Forms.ColumnHeader()
        Me.chdBumpCh2 = New System.Windows.Forms.ColumnHeader()
        Me.chdBumpCh3 = New System.Windows.Forms.ColumnHeader()
        Me.chdBumpCh4 = New System.Windows.Forms.ColumnHeader()
        Me.chdBumpCh5 = New System.Windows.Forms.ColumnHeader()
        Me.chdBumpCh6 = New System.Windows.Forms.ColumnHeader()
        Me.lvwPrint = New System.Windows.Forms.ListView()
        Me.chdSerialNo = New System.Windows.Forms.ColumnHeader()
        Me.chdStationID = New System.Windows.Forms.ColumnHeader()
        Me.chdUserID = New System.Windows.Forms.ColumnHeader()
        Me.chdModel = New System.Windows.Forms.ColumnHeader()
        Me.chdDate = New System.Windows.Forms.ColumnHeader()
        Me.chdJudge = New System.Windows.Forms.ColumnHeader()
        Me.chdItem = New System.Windows.Forms.ColumnHeader()
        Me.chdCh1 = New System.Windows.Forms.ColumnHeader()
        Me.chdCh2 = New System.Windows.Forms.ColumnHeader()
        Me.chdCh3 = New System.Windows.Forms.ColumnHeader()
        Me.chdCh4 = New System.Windows.Forms.ColumnHeader()
        Me.chdCh5 = New System.Windows.Forms.ColumnHeader()
        Me.chdCh6 = New System.Windows.Forms.ColumnHeader()
        Me.splListDetail = New System.Windows.Forms.Splitter()
        Me.pnlDetail = New System.Windows.Forms.Panel()
        Me.txtUserID = New System.Windows.Forms.TextBox()
        Me.lblUserID = New System.Windows.Forms.Label()
        Me.txtStationID = New System.Windows.Forms.TextBox()
        Me.lblStationID = New System.Windows.Forms.Label()
        Me.lvwDetail = New System.Windows.Forms.ListView()
        Me.txtDate = New System.Windows.Forms.TextBox()
        Me.txtSerialNo = New System.Windows.Forms.TextBox()
        Me.lblDate = New System.Windows.Forms.Label()
        Me.lblSerialNo = New System.Windows.Forms.Label()
        Me.btnPrintDetail = New System.Windows.Forms.Button()
        Me.pnlBase = New System.Windows.Forms.Panel()
        Me.splLeftRight = New System.Windows.Forms.Splitter()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnPrint = New System.Windows.Forms.Button()
        Me.btnClipBoard = New System.Windows.Forms.Button()
        Me.pnlButton = New System.Windows.Forms.Panel()
        Me.btnReport = New System.Windows.Forms.Button()
        Me.btnImport = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.pnlLeft.SuspendLayout()
        Me.pnlCondition.SuspendLayout()
        Me.grpBase.SuspendLayout()
        Me.pnlRight.SuspendLayout()
        Me.pnlDetail.SuspendLayout()
        Me.pnlBase.SuspendLayout()
        Me.pnlButton.SuspendLayout()
        Me.SuspendLayout()
        '
        'lvwHistory
        '
        Me.lvwHistory.ContextMenu = Me.mnuList
        Me.lvwHistory.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvwHistory.FullRowSelect = True
        Me.lvwHistory.Location = New System.Drawing.Point(0, 0)
        Me.lvwHistory.MultiSelect = False
        Me.lvwHistory.Name = "lvwHistory"
        Me.lvwHistory.Size = New System.Drawing.Size(544, 255)
        Me.lvwHistory.SmallImageList = Me.ilsHistory
        Me.lvwHistory.TabIndex = 0
        Me.lvwHistory.UseCompatibleStateImageBehavior = False
        Me.lvwHistory.View = System.Windows.Forms.View.Details
        '
        'mnuList
        '
        Me.mnuList.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mniDeleteList, Me.mniChangePasswordList})
        '
        'mniDeleteList
        '
        Me.mniDeleteList.Index = 0
        Me.mniDeleteList.Text = "Delete(&D)"
        '
        'mniChangePasswordList
        '
        Me.mniChangePasswordList.Index = 1
        Me.mniChangePasswordList.Text = "Change Password(&C)"
        '
        'ilsHistory
        '
        Me.ilsHistory.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.ilsHistory.ImageSize = New System.Drawing.Size(16, 16)
        Me.ilsHistory.TransparentColor = System.Drawing.Color.Transparent
        '
        'tvwHistory
        '
        Me.tvwHistory.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.tvwHistory.ContextMenu = Me.mnuTree
        Me.tvwHistory.FullRowSelect = True
        Me.tvwHistory.HideSelection = False
        Me.tvwHistory.ImageIndex = 0
        Me.tvwHistory.ImageList = Me.ilsHistory
        Me.tvwHistory.Indent = 19
        Me.tvwHistory.ItemHeight = 18
        Me.tvwHistory.Location = New System.Drawing.Point(0, 0)
        Me.tvwHistory.Name = "tvwHistory"
        Me.tvwHistory.SelectedImageIndex = 0
        Me.tvwHistory.Size = New System.Drawing.Size(224, 357)
        Me.tvwHistory.TabIndex = 0
        '
        'mnuTree
        '
        Me.mnuTree.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mniDeleteTree, Me.mniChangePasswordTree})
        '
        'mniDeleteTree
        '
        Me.mniDeleteTree.Index = 0
        Me.mniDeleteTree.Text = "Delete(&D)"
        '
        'mniChangePasswordTree
        '
        Me.mniChangePasswordTree.Index = 1
        Me.mniChangePasswordTree.Text = "Change Password(&C)"
        '
        'pnlLeft
        '
        Me.pnlLeft.Controls.Add(Me.pnlCondition)
        Me.pnlLeft.Controls.Add(Me.tvwHistory)
        Me.pnlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlLeft.Location = New System.Drawing.Point(0, 0)
        Me.pnlLeft.Name = "pnlLeft"
        Me.pnlLeft.Size = New System.Drawing.Size(224, 469)
        Me.pnlLeft.TabIndex = 0
        '
        'pnlCondition
        '
        Me.pnlCondition.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlCondition.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlCondition.Controls.Add(Me.grpBase)
        Me.pnlCondition.Controls.Add(Me.chkSerialNo)
        Me.pnlCondition.Controls.Add(Me.chkStationID)
        Me.pnlCondition.Controls.Add(Me.chkUserID)
        Me.pnlCondition.Location = New System.Drawing.Point(3, 360)
        Me.pnlCondition.Name = "pnlCondition"
        Me.pnlCondition.Size = New System.Drawing.Size(224, 104)
        Me.pnlCondition.TabIndex = 2
        '
        'grpBase
        '
        Me.grpBase.Controls.Add(Me.rdbType)
        Me.grpBase.Controls.Add(Me.rdbDate)
        Me.grpBase.Location = New System.Drawing.Point(120, 0)
        Me.grpBase.Name = "grpBase"
        Me.grpBase.Size = New System.Drawing.Size(96, 96)
        Me.grpBase.TabIndex = 4
        Me.grpBase.TabStop = False
        Me.grpBase.Text = "Base"
        '
        'rdbType
        '
        Me.rdbType.Checked = True
        Me.rdbType.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.rdbType.Location = New System.Drawing.Point(8, 24)
        Me.rdbType.Name = "rdbType"
        Me.rdbType.Size = New System.Drawing.Size(80, 24)
        Me.rdbType.TabIndex = 1
        Me.rdbType.TabStop = True
        Me.rdbType.Text = "Type"
        '
        'rdbDate
        '
        Me.rdbDate.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.rdbDate.Location = New System.Drawing.Point(8, 56)
        Me.rdbDate.Name = "rdbDate"
        Me.rdbDate.Size = New System.Drawing.Size(80, 24)
        Me.rdbDate.TabIndex = 0
        Me.rdbDate.Text = "Date"
        '
        'chkSerialNo
        '
        Me.chkSerialNo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkSerialNo.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chkSerialNo.Location = New System.Drawing.Point(16, 8)
        Me.chkSerialNo.Name = "chkSerialNo"
        Me.chkSerialNo.Size = New System.Drawing.Size(104, 24)
        Me.chkSerialNo.TabIndex = 0
        Me.chkSerialNo.Text = "Serial No"
        '
        'chkStationID
        '
        Me.chkStationID.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkStationID.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chkStationID.Location = New System.Drawing.Point(16, 40)
        Me.chkStationID.Name = "chkStationID"
        Me.chkStationID.Size = New System.Drawing.Size(104, 24)
        Me.chkStationID.TabIndex = 1
        Me.chkStationID.Text = "Station ID"
        '
        'chkUserID
        '
        Me.chkUserID.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkUserID.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chkUserID.Location = New System.Drawing.Point(16, 72)
        Me.chkUserID.Name = "chkUserID"
        Me.chkUserID.Size = New System.Drawing.Size(104, 24)
        Me.chkUserID.TabIndex = 2
        Me.chkUserID.Text = "User ID"
        '
        'pnlRight
        '
        Me.pnlRight.Controls.Add(Me.lvwPrintTest)
        Me.pnlRight.Controls.Add(Me.lvwPrint)
        Me.pnlRight.Controls.Add(Me.lvwHistory)
        Me.pnlRight.Controls.Add(Me.splListDetail)
        Me.pnlRight.Controls.Add(Me.pnlDetail)
        Me.pnlRight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlRight.Location = New System.Drawing.Point(232, 0)
        Me.pnlRight.Name = "pnlRight"
        Me.pnlRight.Size = New System.Drawing.Size(544, 469)
        Me.pnlRight.TabIndex = 2
        '
        'lvwPrintTest
        '
        Me.lvwPrintTest.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chdSno, Me.chdSID, Me.chdUID, Me.chdMdl, Me.chdDt, Me.chdJdg, Me.chdBumpItem, Me.chdBumpCh1, Me.chdBumpCh2, Me.chdBumpCh3, Me.chdBumpCh4, Me.chdBumpCh5, Me.chdBumpCh6})
        Me.lvwPrintTest.Location = New System.Drawing.Point(50, 148)
        Me.lvwPrintTest.Name = "lvwPrintTest"
        Me.lvwPrintTest.Size = New System.Drawing.Size(505, 107)
        Me.lvwPrintTest.TabIndex = 4
        Me.lvwPrintTest.UseCompatibleStateImageBehavior = False
        Me.lvwPrintTest.View = System.Windows.Forms.View.Details
        Me.lvwPrintTest.Visible = False
        '
        'chdSno
        '
        Me.chdSno.Text = "SerialNo"
        '
        'chdSID
        '
        Me.chdSID.Text = "StationID"
        '
        'chdUID
        '
        Me.chdUID.Text = "UserID"
        '
        'chdMdl
        '
        Me.chdMdl.Text = "Model"
        '
        'chdDt
        '
        Me.chdDt.Text = "Date Time"
        '
        'chdJdg
        '
        Me.chdJdg.Text = "Judge"
        '
        'chdBumpItem
        '
        Me.chdBumpItem.Text = ""
        '
        'chdBumpCh1
        '
        Me.chdBumpCh1.Text = "Channel 1"
        Me.chdBumpCh1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'chdBumpCh2
        '
        Me.chdBumpCh2.Text = "Channel 2"
        Me.chdBumpCh2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'chdBumpCh3
        '
        Me.chdBumpCh3.Text = "Channel 3"
        Me.chdBumpCh3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'chdBumpCh4
        '
        Me.chdBumpCh4.Text = "Channel 4"
        Me.chdBumpCh4.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'chdBumpCh5
        '
        Me.chdBumpCh5.Text = "Channel 5"
        Me.chdBumpCh5.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'chdBumpCh6
        '
        Me.chdBumpCh6.Text = "Channel 6"
        Me.chdBumpCh6.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lvwPrint
        '
        Me.lvwPrint.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chdSerialNo, Me.chdStationID, Me.chdUserID, Me.chdModel, Me.chdDate, Me.chdJudge, Me.chdItem, Me.chdCh1, Me.chdCh2, Me.chdCh3, Me.chdCh4, Me.chdCh5, Me.chdCh6})
        Me.lvwPrint.Location = New System.Drawing.Point(51, 28)
        Me.lvwPrint.Name = "lvwPrint"
        Me.lvwPrint.Size = New System.Drawing.Size(504, 114)
        Me.lvwPrint.TabIndex = 3
        Me.lvwPrint.UseCompatibleStateImageBehavior = False
        Me.lvwPrint.View = System.Windows.Forms.View.Details
        Me.lvwPrint.Visible = False
        '
        'chdSerialNo
        '
        Me.chdSerialNo.Text = "SerialNo"
        '
        'chdStationID
        '
        Me.chdStationID.Text = "StationID"
        '
        'chdUserID
        '
        Me.chdUserID.Text = "UserID"
        '
        'chdModel
        '
        Me.chdModel.Text = "Model"
        '
        'chdDate
        '
        Me.chdDate.Text = "Date Time"
        '
        'chdJudge
        '
        Me.chdJudge.Text = "Judge"
        '
        'chdItem
        '
        Me.chdItem.Text = ""
        '
        'chdCh1
        '
        Me.chdCh1.Text = "Channel 1"
        Me.chdCh1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'chdCh2
        '
        Me.chdCh2.Text = "Channel 2"
        Me.chdCh2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'chdCh3
        '
        Me.chdCh3.Text = "Channel 3"
        Me.chdCh3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'chdCh4
        '
        Me.chdCh4.Text = "Channel 4"
        Me.chdCh4.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'chdCh5
        '
        Me.chdCh5.Text = "Channel 5"
        Me.chdCh5.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'chdCh6
        '
        Me.chdCh6.Text = "Channel 6"
        Me.chdCh6.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'splListDetail
        '
        Me.splListDetail.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.splListDetail.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.splListDetail.Location = New System.Drawing.Point(0, 255)
        Me.splListDetail.Name = "splListDetail"
        Me.splListDetail.Size = New System.Drawing.Size(544, 9)
        Me.splListDetail.TabIndex = 1
        Me.splListDetail.TabStop = False
        '
        'pnlDetail
        '
        Me.pnlDetail.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlDetail.Controls.Add(Me.txtUserID)
        Me.pnlDetail.Controls.Add(Me.lblUserID)
        Me.pnlDetail.Controls.Add(Me.txtStationID)
        Me.pnlDetail.Controls.Add(Me.lblStationID)
        Me.pnlDetail.Controls.Add(Me.lvwDetail)
        Me.pnlDetail.Controls.Add(Me.txtDate)
        Me.pnlDetail.Controls.Add(Me.txtSerialNo)
        Me.pnlDetail.Controls.Add(Me.lblDate)
        Me.pnlDetail.Controls.Add(Me.lblSerialNo)
        Me.pnlDetail.Controls.Add(Me.btnPrintDetail)
        Me.pnlDetail.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlDetail.Location = New System.Drawing.Point(0, 264)
        Me.pnlDetail.Name = "pnlDetail"
        Me.pnlDetail.Size = New System.Drawing.Size(544, 205)
        Me.pnlDetail.TabIndex = 2
        '
        'txtUserID
        '
        Me.txtUserID.Location = New System.Drawing.Point(116, 63)
        Me.txtUserID.Name = "txtUserID"
        Me.txtUserID.ReadOnly = True
        Me.txtUserID.Size = New System.Drawing.Size(116, 27)
        Me.txtUserID.TabIndex = 24
        '
        'lblUserID
        '
        Me.lblUserID.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblUserID.Location = New System.Drawing.Point(18, 63)
        Me.lblUserID.Name = "lblUserID"
        Me.lblUserID.Size = New System.Drawing.Size(71, 21)
        Me.lblUserID.TabIndex = 23
        Me.lblUserID.Text = "User ID"
        '
        'txtStationID
        '
        Me.txtStationID.Location = New System.Drawing.Point(116, 36)
        Me.txtStationID.Name = "txtStationID"
        Me.txtStationID.ReadOnly = True
        Me.txtStationID.Size = New System.Drawing.Size(116, 27)
        Me.txtStationID.TabIndex = 22
        '
        'lblStationID
        '
        Me.lblStationID.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblStationID.Location = New System.Drawing.Point(17, 36)
        Me.lblStationID.Name = "lblStationID"
        Me.lblStationID.Size = New System.Drawing.Size(82, 21)
        Me.lblStationID.TabIndex = 21
        Me.lblStationID.Text = "Station ID"
        '
        'lvwDetail
        '
        Me.lvwDetail.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lvwDetail.FullRowSelect = True
        Me.lvwDetail.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvwDetail.LabelWrap = False
        Me.lvwDetail.Location = New System.Drawing.Point(0, 100)
        Me.lvwDetail.MultiSelect = False
        Me.lvwDetail.Name = "lvwDetail"
        Me.lvwDetail.Size = New System.Drawing.Size(540, 101)
        Me.lvwDetail.TabIndex = 14
        Me.lvwDetail.UseCompatibleStateImageBehavior = False
        Me.lvwDetail.View = System.Windows.Forms.View.Details
        '
        'txtDate
        '
        Me.txtDate.Location = New System.Drawing.Point(342, 9)
        Me.txtDate.Name = "txtDate"
        Me.txtDate.ReadOnly = True
        Me.txtDate.Size = New System.Drawing.Size(193, 27)
        Me.txtDate.TabIndex = 20
        '
        'txtSerialNo
        '
        Me.txtSerialNo.Location = New System.Drawing.Point(116, 9)
        Me.txtSerialNo.Name = "txtSerialNo"
        Me.txtSerialNo.ReadOnly = True
        Me.txtSerialNo.Size = New System.Drawing.Size(116, 27)
        Me.txtSerialNo.TabIndex = 19
        '
        'lblDate
        '
        Me.lblDate.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblDate.Location = New System.Drawing.Point(256, 9)
        Me.lblDate.Name = "lblDate"
        Me.lblDate.Size = New System.Drawing.Size(83, 22)
        Me.lblDate.TabIndex = 17
        Me.lblDate.Text = "Date Time"
        '
        'lblSerialNo
        '
        Me.lblSerialNo.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblSerialNo.Location = New System.Drawing.Point(17, 9)
        Me.lblSerialNo.Name = "lblSerialNo"
        Me.lblSerialNo.Size = New System.Drawing.Size(71, 21)
        Me.lblSerialNo.TabIndex = 16
        Me.lblSerialNo.Text = "Serial No"
        '
        'btnPrintDetail
        '
        Me.btnPrintDetail.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPrintDetail.Image = CType(resources.GetObject("btnPrintDetail.Image"), System.Drawing.Image)
        Me.btnPrintDetail.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnPrintDetail.Location = New System.Drawing.Point(509, 72)
        Me.btnPrintDetail.Name = "btnPrintDetail"
        Me.btnPrintDetail.Size = New System.Drawing.Size(26, 26)
        Me.btnPrintDetail.TabIndex = 13
        '
        'pnlBase
        '
        Me.pnlBase.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.pnlBase.Controls.Add(Me.pnlRight)
        Me.pnlBase.Controls.Add(Me.splLeftRight)
        Me.pnlBase.Controls.Add(Me.pnlLeft)
        Me.pnlBase.Location = New System.Drawing.Point(8, 40)
        Me.pnlBase.Name = "pnlBase"
        Me.pnlBase.Size = New System.Drawing.Size(776, 469)
        Me.pnlBase.TabIndex = 0
        '
        'splLeftRight
        '
        Me.splLeftRight.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.splLeftRight.Location = New System.Drawing.Point(224, 0)
        Me.splLeftRight.Name = "splLeftRight"
        Me.splLeftRight.Size = New System.Drawing.Size(8, 469)
        Me.splLeftRight.TabIndex = 1
        Me.splLeftRight.TabStop = False
        '
        'btnSave
        '
        Me.btnSave.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnSave.Location = New System.Drawing.Point(32, 8)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(26, 26)
        Me.btnSave.TabIndex = 1
        '
        'btnPrint
        '
        Me.btnPrint.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnPrint.Location = New System.Drawing.Point(0, 8)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(26, 26)
        Me.btnPrint.TabIndex = 0
        '
        'btnClipBoard
        '
        Me.btnClipBoard.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnClipBoard.Location = New System.Drawing.Point(64, 8)
        Me.btnClipBoard.Name = "btnClipBoard"
        Me.btnClipBoard.Size = New System.Drawing.Size(26, 26)
        Me.btnClipBoard.TabIndex = 2
        '
        'pnlButton
        '
        Me.pnlButton.Controls.Add(Me.btnSave)
        Me.pnlButton.Controls.Add(Me.btnClipBoard)
        Me.pnlButton.Controls.Add(Me.btnPrint)
        Me.pnlButton.Location = New System.Drawing.Point(8, 0)
        Me.pnlButton.Name = "pnlButton"
        Me.pnlButton.Size = New System.Drawing.Size(100, 40)
        Me.pnlButton.TabIndex = 2
        '
        'btnReport
        '
        Me.btnReport.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnReport.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnReport.Location = New System.Drawing.Point(240, 8)
        Me.btnReport.Name = "btnReport"
        Me.btnReport.Size = New System.Drawing.Size(280, 26)
        Me.btnReport.TabIndex = 3
        Me.btnReport.Text = "Bump test && Calibration Report"
        '
        'btnImport
        '
        Me.btnImport.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnImport.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnImport.Location = New System.Drawing.Point(115, 8)
        Me.btnImport.Name = "btnImport"
        Me.btnImport.Size = New System.Drawing.Size(116, 26)
        Me.btnImport.TabIndex = 6
        Me.btnImport.Text = "Import"
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnClose.Location = New System.Drawing.Point(687, 8)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(96, 26)
        Me.btnClose.TabIndex = 7
        Me.btnClose.Text = "Exit"
        '
        'frmLog
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(8, 20)
        Me.ClientSize = New System.Drawing.Size(792, 519)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnImport)
        Me.Controls.Add(Me.pnlButton)
        Me.Controls.Add(Me.pnlBase)
        Me.Controls.Add(Me.btnReport)
        Me.Font = New System.Drawing.Font("Tahoma", 12.0!)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "frmLog"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Single Module Data Viewer"
        Me.pnlLeft.ResumeLayout(False)
        Me.pnlCondition.ResumeLayout(False)
        Me.grpBase.ResumeLayout(False)
        Me.pnlRight.ResumeLayout(False)
        Me.pnlDetail.ResumeLayout(False)
        Me.pnlDetail.PerformLayout()
        Me.pnlBase.ResumeLayout(False)
        Me.pnlButton.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
