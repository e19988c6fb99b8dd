Partial Class frmDisplayCompleteTransactionDetail
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDisplayCompleteTransactionDetail))
        Me.dtpBillEndDate = New System.Windows.Forms.DateTimePicker()
        Me.lblToDate = New System.Windows.Forms.Label()
        Me.cboBillFrontPart = New System.Windows.Forms.ComboBox()
        Me.lblBillNumberSeparator = New System.Windows.Forms.Label()
        Me.txtBillRearPart = New System.Windows.Forms.TextBox()
        Me.lvwBillNumber = New System.Windows.Forms.ListView()
        Me.chdNo = New System.Windows.Forms.ColumnHeader()
        Me.chdVoidBillNumber = New System.Windows.Forms.ColumnHeader()
        Me.chdPaidTime = New System.Windows.Forms.ColumnHeader()
        Me.chdTableName = New System.Windows.Forms.ColumnHeader()
        Me.lvwShowBillDetail = New System.Windows.Forms.ListView()
        Me.chdVoidStatus = New System.Windows.Forms.ColumnHeader()
        Me.chdVoidProductName = New System.Windows.Forms.ColumnHeader()
        Me.chdVoidAmount = New System.Windows.Forms.ColumnHeader()
        Me.chdVoidPricePerUnit = New System.Windows.Forms.ColumnHeader()
        Me.chdTotalPrice = New System.Windows.Forms.ColumnHeader()
        Me.grbDisplayTransactionDetail = New System.Windows.Forms.GroupBox()
        Me.lblBillTotalPrice = New System.Windows.Forms.Label()
        Me.lblBillPrice = New System.Windows.Forms.Label()
        Me.txtPaidTime = New System.Windows.Forms.Label()
        Me.txtCustomerName = New System.Windows.Forms.Label()
        Me.txtReceiptNumber = New System.Windows.Forms.Label()
        Me.lblReceiptNumber = New System.Windows.Forms.Label()
        Me.lblPaidTime = New System.Windows.Forms.Label()
        Me.lblCustomerName = New System.Windows.Forms.Label()
        Me.chkPrintVoidReceipt = New System.Windows.Forms.CheckBox()
        Me.chkPrintInSmallReceipt = New System.Windows.Forms.CheckBox()
        Me.lvwCMDetail = New System.Windows.Forms.ListView()
        Me.chdCMDetailNo = New System.Windows.Forms.ColumnHeader()
        Me.chdCMDetail = New System.Windows.Forms.ColumnHeader()
        Me.chdCMAmount = New System.Windows.Forms.ColumnHeader()
        Me.chkAlreadyPrintCloneOrder = New System.Windows.Forms.CheckBox()
        Me.xcmdCloneTransaction = New MyXPButton.MyXPButton()
        Me.xcmdReprintBill = New MyXPButton.MyXPButton()
        Me.xcmdSubmitVoidBill = New MyXPButton.MyXPButton()
        Me.xcmdChangeProduct = New MyXPButton.MyXPButton()
        Me.grbSearchCompleteTransactionDetail = New System.Windows.Forms.GroupBox()
        Me.cmdKeyBoard = New MyXPButton.MyXPButton()
        Me.chkIncludeVoidTransaction = New System.Windows.Forms.CheckBox()
        Me.cmdSearchBill = New MyXPButton.MyXPButton()
        Me.dtpBillStartDate = New System.Windows.Forms.DateTimePicker()
        Me.optSearchBillByDate = New System.Windows.Forms.RadioButton()
        Me.cmdSelectBill = New MyXPButton.MyXPButton()
        Me.optSearchBillByBillNumber = New System.Windows.Forms.RadioButton()
        Me.txtBillReferenceNo = New System.Windows.Forms.TextBox()
        Me.grbNumberKeyPad = New System.Windows.Forms.GroupBox()
        Me.xcmdHide = New MyXPButton.MyXPButton()
        Me.xcmdKeypadClear = New MyXPButton.MyXPButton()
        Me.xcmdKeypadBack = New MyXPButton.MyXPButton()
        Me.xcmdZero = New MyXPButton.MyXPButton()
        Me.xcmdKeypadOk = New MyXPButton.MyXPButton()
        Me.xcmdFive = New MyXPButton.MyXPButton()
        Me.xcmdThree = New MyXPButton.MyXPButton()
        Me.xcmdFour = New MyXPButton.MyXPButton()
        Me.xcmdTwo = New MyXPButton.MyXPButton()
        Me.xcmdNine = New MyXPButton.MyXPButton()
        Me.xcmdOne = New MyXPButton.MyXPButton()
        Me.xcmdEight = New MyXPButton.MyXPButton()
        Me.xcmdSix = New MyXPButton.MyXPButton()
        Me.xcmdSeven = New MyXPButton.MyXPButton()
        Me.lblReceiptTypeNormal = New System.Windows.Forms.Label()
        Me.pnlHeader = New ExtendedDotNET.Controls.Panels.Panel()
        Me.cmdClose = New MyXPButton.MyXPButton()
        Me.lblHeader = New System.Windows.Forms.Label()
        Me.picReprintTransaction = New System.Windows.Forms.PictureBox()
        Me.picVoidTransaction = New System.Windows.Forms.PictureBox()
        Me.cboReceiptType = New System.Windows.Forms.ComboBox()
        Me.lblReceiptType = New System.Windows.Forms.Label()
        Me.grbDisplayTransactionDetail.SuspendLayout()
        Me.grbSearchCompleteTransactionDetail.SuspendLayout()
        Me.grbNumberKeyPad.SuspendLayout()
        Me.pnlHeader.SuspendLayout()
        CType(Me.picReprintTransaction, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picVoidTransaction, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dtpBillEndDate
        '
        Me.dtpBillEndDate.CalendarFont = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.dtpBillEndDate.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.dtpBillEndDate.Location = New System.Drawing.Point(193, 60)
        Me.dtpBillEndDate.Name = "dtpBillEndDate"
        Me.dtpBillEndDate.Size = New System.Drawing.Size(282, 27)
        Me.dtpBillEndDate.TabIndex = 1
        Me.dtpBillEndDate.Value = New Date(2003, 3, 27, 15, 21, 55, 593)
        '
        'lblToDate
        '
        Me.lblToDate.BackColor = System.Drawing.Color.Transparent
        Me.lblToDate.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblToDate.ForeColor = System.Drawing.Color.Navy
        Me.lblToDate.Location = New System.Drawing.Point(155, 63)
        Me.lblToDate.Name = "lblToDate"
        Me.lblToDate.Size = New System.Drawing.Size(32, 24)
        Me.lblToDate.TabIndex = 62
        Me.lblToDate.Text = "ถึง"
        '
        'cboBillFrontPart
        '
        Me.cboBillFrontPart.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboBillFrontPart.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cboBillFrontPart.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cboBillFrontPart.ItemHeight = 19
        Me.cboBillFrontPart.Location = New System.Drawing.Point(193, 93)
        Me.cboBillFrontPart.Name = "cboBillFrontPart"
        Me.cboBillFrontPart.Size = New System.Drawing.Size(120, 27)
        Me.cboBillFrontPart.TabIndex = 2
        '
        'lblBillNumberSeparator
        '
        Me.lblBillNumberSeparator.BackColor = System.Drawing.Color.Transparent
        Me.lblBillNumberSeparator.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblBillNumberSeparator.ForeColor = System.Drawing.Color.Navy
        Me.lblBillNumberSeparator.Location = New System.Drawing.Point(320, 93)
        Me.lblBillNumberSeparator.Name = "lblBillNumberSeparator"
        Me.lblBillNumberSeparator.Size = New System.Drawing.Size(16, 24)
        Me.lblBillNumberSeparator.TabIndex = 65
        Me.lblBillNumberSeparator.Text = "/"
        '
        'txtBillRearPart
        '
        Me.txtBillRearPart.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.txtBillRearPart.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtBillRearPart.Location = New System.Drawing.Point(342, 93)
        Me.txtBillRearPart.MaxLength = 6
        Me.txtBillRearPart.Name = "txtBillRearPart"
        Me.txtBillRearPart.Size = New System.Drawing.Size(133, 27)
        Me.txtBillRearPart.TabIndex = 3
        '
        'lvwBillNumber
        '
        Me.lvwBillNumber.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chdNo, Me.chdVoidBillNumber, Me.chdPaidTime, Me.chdTableName})
        Me.lvwBillNumber.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lvwBillNumber.FullRowSelect = True
        Me.lvwBillNumber.GridLines = True
        Me.lvwBillNumber.Location = New System.Drawing.Point(9, 176)
        Me.lvwBillNumber.MultiSelect = False
        Me.lvwBillNumber.Name = "lvwBillNumber"
        Me.lvwBillNumber.Size = New System.Drawing.Size(466, 334)
        Me.lvwBillNumber.TabIndex = 5
        Me.lvwBillNumber.UseCompatibleStateImageBehavior = False
        Me.lvwBillNumber.View = System.Windows.Forms.View.Details
        '
        'chdNo
        '
        Me.chdNo.Text = ""
        Me.chdNo.Width = 20
        '
        'chdVoidBillNumber
        '
        Me.chdVoidBillNumber.Text = "เลขที่ใบเสร็จ"
        Me.chdVoidBillNumber.Width = 188
        '
        'chdPaidTime
        '
        Me.chdPaidTime.Text = "เวลาที่จ่ายเงิน"
        Me.chdPaidTime.Width = 155
        '
        'chdTableName
        '
        Me.chdTableName.Text = "โต๊ะ"
        Me.chdTableName.Width = 75
        '
        'lvwShowBillDetail
        '
        Me.lvwShowBillDetail.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chdVoidStatus, Me.chdVoidProductName, Me.chdVoidAmount, Me.chdVoidPricePerUnit, Me.chdTotalPrice})
        Me.lvwShowBillDetail.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lvwShowBillDetail.FullRowSelect = True
        Me.lvwShowBillDetail.GridLines = True
        Me.lvwShowBillDetail.Location = New System.Drawing.Point(6, 111)
        Me.lvwShowBillDetail.Name = "lvwShowBillDetail"
        Me.lvwShowBillDetail.Size = New System.Drawing.Size(483, 399)
        Me.lvwShowBillDetail.TabIndex = 69
        Me.lvwShowBillDetail.UseCompatibleStateImageBehavior = False
        Me.lvwShowBillDetail.View = System.Windows.Forms.View.Details
        '
        'chdVoidStatus
        '
        Me.chdVoidStatus.Text = ""
        Me.chdVoidStatus.Width = 15
        '
        'chdVoidProductName
        '
        Me.chdVoidProductName.Text = "             รายการ"
        Me.chdVoidProductName.Width = 201
        '
        'chdVoidAmount
        '
        Me.chdVoidAmount.Text = "จำนวน"
        Me.chdVoidAmount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.chdVoidAmount.Width = 64
        '
        'chdVoidPricePerUnit
        '
        Me.chdVoidPricePerUnit.Text = "ราคา/หน่วย"
        Me.chdVoidPricePerUnit.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.chdVoidPricePerUnit.Width = 85
        '
        'chdTotalPrice
        '
        Me.chdTotalPrice.Text = "ราคารวม    "
        Me.chdTotalPrice.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.chdTotalPrice.Width = 83
        '
        'grbDisplayTransactionDetail
        '
        Me.grbDisplayTransactionDetail.Controls.Add(Me.lblBillTotalPrice)
        Me.grbDisplayTransactionDetail.Controls.Add(Me.lblBillPrice)
        Me.grbDisplayTransactionDetail.Controls.Add(Me.txtPaidTime)
        Me.grbDisplayTransactionDetail.Controls.Add(Me.txtCustomerName)
        Me.grbDisplayTransactionDetail.Controls.Add(Me.txtReceiptNumber)
        Me.grbDisplayTransactionDetail.Controls.Add(Me.lblReceiptNumber)
        Me.grbDisplayTransactionDetail.Controls.Add(Me.lblPaidTime)
        Me.grbDisplayTransactionDetail.Controls.Add(Me.lblCustomerName)
        Me.grbDisplayTransactionDetail.Controls.Add(Me.chkPrintVoidReceipt)
        Me.grbDisplayTransactionDetail.Controls.Add(Me.chkPrintInSmallReceipt)
        Me.grbDisplayTransactionDetail.Controls.Add(Me.lvwShowBillDetail)
        Me.grbDisplayTransactionDetail.Controls.Add(Me.lvwCMDetail)
        Me.grbDisplayTransactionDetail.Controls.Add(Me.chkAlreadyPrintCloneOrder)
        Me.grbDisplayTransactionDetail.Controls.Add(Me.xcmdCloneTransaction)
        Me.grbDisplayTransactionDetail.Controls.Add(Me.xcmdReprintBill)
        Me.grbDisplayTransactionDetail.Controls.Add(Me.xcmdSubmitVoidBill)
        Me.grbDisplayTransactionDetail.Controls.Add(Me.xcmdChangeProduct)
        Me.grbDisplayTransactionDetail.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.grbDisplayTransactionDetail.Location = New System.Drawing.Point(495, 96)
        Me.grbDisplayTransactionDetail.Name = "grbDisplayTransactionDetail"
        Me.grbDisplayTransactionDetail.Size = New System.Drawing.Size(495, 563)
        Me.grbDisplayTransactionDetail.TabIndex = 2
        Me.grbDisplayTransactionDetail.TabStop = False
        Me.grbDisplayTransactionDetail.Text = "รายละเอียดของใบเสร็จที่เลือก"
        '
        'lblBillTotalPrice
        '
        Me.lblBillTotalPrice.AutoSize = True
        Me.lblBillTotalPrice.BackColor = System.Drawing.Color.Transparent
        Me.lblBillTotalPrice.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblBillTotalPrice.ForeColor = System.Drawing.Color.Navy
        Me.lblBillTotalPrice.Location = New System.Drawing.Point(180, 519)
        Me.lblBillTotalPrice.Name = "lblBillTotalPrice"
        Me.lblBillTotalPrice.Size = New System.Drawing.Size(149, 19)
        Me.lblBillTotalPrice.TabIndex = 118
        Me.lblBillTotalPrice.Text = "จำนวนเงินทั้งหมด :"
        Me.lblBillTotalPrice.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblBillPrice
        '
        Me.lblBillPrice.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblBillPrice.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblBillPrice.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblBillPrice.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblBillPrice.Location = New System.Drawing.Point(335, 516)
        Me.lblBillPrice.Name = "lblBillPrice"
        Me.lblBillPrice.Size = New System.Drawing.Size(145, 24)
        Me.lblBillPrice.TabIndex = 119
        Me.lblBillPrice.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtPaidTime
        '
        Me.txtPaidTime.BackColor = System.Drawing.Color.LightCyan
        Me.txtPaidTime.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPaidTime.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.txtPaidTime.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtPaidTime.Location = New System.Drawing.Point(113, 72)
        Me.txtPaidTime.Name = "txtPaidTime"
        Me.txtPaidTime.Size = New System.Drawing.Size(192, 24)
        Me.txtPaidTime.TabIndex = 115
        Me.txtPaidTime.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtCustomerName
        '
        Me.txtCustomerName.BackColor = System.Drawing.Color.LightCyan
        Me.txtCustomerName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCustomerName.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.txtCustomerName.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtCustomerName.Location = New System.Drawing.Point(113, 46)
        Me.txtCustomerName.Name = "txtCustomerName"
        Me.txtCustomerName.Size = New System.Drawing.Size(192, 24)
        Me.txtCustomerName.TabIndex = 116
        Me.txtCustomerName.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtReceiptNumber
        '
        Me.txtReceiptNumber.BackColor = System.Drawing.Color.LightCyan
        Me.txtReceiptNumber.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtReceiptNumber.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.txtReceiptNumber.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtReceiptNumber.Location = New System.Drawing.Point(113, 20)
        Me.txtReceiptNumber.Name = "txtReceiptNumber"
        Me.txtReceiptNumber.Size = New System.Drawing.Size(192, 24)
        Me.txtReceiptNumber.TabIndex = 114
        Me.txtReceiptNumber.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblReceiptNumber
        '
        Me.lblReceiptNumber.BackColor = System.Drawing.Color.Transparent
        Me.lblReceiptNumber.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblReceiptNumber.ForeColor = System.Drawing.Color.Navy
        Me.lblReceiptNumber.Location = New System.Drawing.Point(5, 20)
        Me.lblReceiptNumber.Name = "lblReceiptNumber"
        Me.lblReceiptNumber.Size = New System.Drawing.Size(110, 18)
        Me.lblReceiptNumber.TabIndex = 111
        Me.lblReceiptNumber.Text = "เลขที่ใบเสร็จ :"
        Me.lblReceiptNumber.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblPaidTime
        '
        Me.lblPaidTime.BackColor = System.Drawing.Color.Transparent
        Me.lblPaidTime.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblPaidTime.ForeColor = System.Drawing.Color.Navy
        Me.lblPaidTime.Location = New System.Drawing.Point(5, 74)
        Me.lblPaidTime.Name = "lblPaidTime"
        Me.lblPaidTime.Size = New System.Drawing.Size(110, 18)
        Me.lblPaidTime.TabIndex = 113
        Me.lblPaidTime.Text = "วัน-เวลา :"
        Me.lblPaidTime.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblCustomerName
        '
        Me.lblCustomerName.BackColor = System.Drawing.Color.Transparent
        Me.lblCustomerName.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblCustomerName.ForeColor = System.Drawing.Color.Navy
        Me.lblCustomerName.Location = New System.Drawing.Point(5, 46)
        Me.lblCustomerName.Name = "lblCustomerName"
        Me.lblCustomerName.Size = New System.Drawing.Size(110, 18)
        Me.lblCustomerName.TabIndex = 112
        Me.lblCustomerName.Text = "ชื่อลูกค้า :"
        Me.lblCustomerName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkPrintVoidReceipt
        '
        Me.chkPrintVoidReceipt.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.chkPrintVoidReceipt.ForeColor = System.Drawing.Color.Navy
        Me.chkPrintVoidReceipt.Location = New System.Drawing.Point(6, 530)
        Me.chkPrintVoidReceipt.Name = "chkPrintVoidReceipt"
        Me.chkPrintVoidReceipt.Size = New System.Drawing.Size(153, 24)
        Me.chkPrintVoidReceipt.TabIndex = 76
        Me.chkPrintVoidReceipt.Text = "พิมพ์ใบเสร็จที่ยกเลิก"
        '
        'chkPrintInSmallReceipt
        '
        Me.chkPrintInSmallReceipt.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.chkPrintInSmallReceipt.ForeColor = System.Drawing.Color.Navy
        Me.chkPrintInSmallReceipt.Location = New System.Drawing.Point(6, 530)
        Me.chkPrintInSmallReceipt.Name = "chkPrintInSmallReceipt"
        Me.chkPrintInSmallReceipt.Size = New System.Drawing.Size(153, 24)
        Me.chkPrintInSmallReceipt.TabIndex = 1
        Me.chkPrintInSmallReceipt.Text = "พิมพ์ใบเสร็จอย่างย่อ"
        '
        'lvwCMDetail
        '
        Me.lvwCMDetail.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chdCMDetailNo, Me.chdCMDetail, Me.chdCMAmount})
        Me.lvwCMDetail.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lvwCMDetail.FullRowSelect = True
        Me.lvwCMDetail.GridLines = True
        Me.lvwCMDetail.Location = New System.Drawing.Point(6, 111)
        Me.lvwCMDetail.Name = "lvwCMDetail"
        Me.lvwCMDetail.Size = New System.Drawing.Size(483, 399)
        Me.lvwCMDetail.TabIndex = 0
        Me.lvwCMDetail.UseCompatibleStateImageBehavior = False
        Me.lvwCMDetail.View = System.Windows.Forms.View.Details
        '
        'chdCMDetailNo
        '
        Me.chdCMDetailNo.Text = ""
        Me.chdCMDetailNo.Width = 15
        '
        'chdCMDetail
        '
        Me.chdCMDetail.Text = "             รายการ"
        Me.chdCMDetail.Width = 316
        '
        'chdCMAmount
        '
        Me.chdCMAmount.Text = "จำนวนเงิน   "
        Me.chdCMAmount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.chdCMAmount.Width = 111
        '
        'chkAlreadyPrintCloneOrder
        '
        Me.chkAlreadyPrintCloneOrder.AutoSize = True
        Me.chkAlreadyPrintCloneOrder.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.chkAlreadyPrintCloneOrder.ForeColor = System.Drawing.Color.Navy
        Me.chkAlreadyPrintCloneOrder.Location = New System.Drawing.Point(5, 530)
        Me.chkAlreadyPrintCloneOrder.Name = "chkAlreadyPrintCloneOrder"
        Me.chkAlreadyPrintCloneOrder.Size = New System.Drawing.Size(154, 20)
        Me.chkAlreadyPrintCloneOrder.TabIndex = 123
        Me.chkAlreadyPrintCloneOrder.Text = "พิมพ์รายการที่จะสร้าง"
        Me.chkAlreadyPrintCloneOrder.UseVisualStyleBackColor = True
        '
        'xcmdCloneTransaction
        '
        Me.xcmdCloneTransaction.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdCloneTransaction.BackColor = System.Drawing.Color.Transparent
        Me.xcmdCloneTransaction.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdCloneTransaction.BtnStyle = MyXPButton.emunType.XPStyle.FullColor
        Me.xcmdCloneTransaction.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdCloneTransaction.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xcmdCloneTransaction.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xcmdCloneTransaction.ForeColor = System.Drawing.Color.Navy
        Me.xcmdCloneTransaction.Image = CType(resources.GetObject("xcmdCloneTransaction.Image"), System.Drawing.Image)
        Me.xcmdCloneTransaction.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.xcmdCloneTransaction.Location = New System.Drawing.Point(313, 20)
        Me.xcmdCloneTransaction.Name = "xcmdCloneTransaction"
        Me.xcmdCloneTransaction.Size = New System.Drawing.Size(144, 78)
        Me.xcmdCloneTransaction.TabIndex = 122
        Me.xcmdCloneTransaction.Text = "สร้างใบเสร็จใหม่"
        Me.xcmdCloneTransaction.UseVisualStyleBackColor = False
        '
        'xcmdReprintBill
        '
        Me.xcmdReprintBill.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdReprintBill.BackColor = System.Drawing.Color.Transparent
        Me.xcmdReprintBill.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdReprintBill.BtnStyle = MyXPButton.emunType.XPStyle.FullColor
        Me.xcmdReprintBill.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdReprintBill.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xcmdReprintBill.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xcmdReprintBill.ForeColor = System.Drawing.Color.Navy
        Me.xcmdReprintBill.Image = CType(resources.GetObject("xcmdReprintBill.Image"), System.Drawing.Image)
        Me.xcmdReprintBill.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.xcmdReprintBill.Location = New System.Drawing.Point(312, 20)
        Me.xcmdReprintBill.Name = "xcmdReprintBill"
        Me.xcmdReprintBill.Size = New System.Drawing.Size(144, 78)
        Me.xcmdReprintBill.TabIndex = 120
        Me.xcmdReprintBill.Text = "พิมพ์ใบเสร็จ"
        Me.xcmdReprintBill.UseVisualStyleBackColor = False
        '
        'xcmdSubmitVoidBill
        '
        Me.xcmdSubmitVoidBill.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdSubmitVoidBill.BackColor = System.Drawing.Color.Transparent
        Me.xcmdSubmitVoidBill.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdSubmitVoidBill.BtnStyle = MyXPButton.emunType.XPStyle.FullColor
        Me.xcmdSubmitVoidBill.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdSubmitVoidBill.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xcmdSubmitVoidBill.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xcmdSubmitVoidBill.ForeColor = System.Drawing.Color.Navy
        Me.xcmdSubmitVoidBill.Image = CType(resources.GetObject("xcmdSubmitVoidBill.Image"), System.Drawing.Image)
        Me.xcmdSubmitVoidBill.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.xcmdSubmitVoidBill.Location = New System.Drawing.Point(312, 20)
        Me.xcmdSubmitVoidBill.Name = "xcmdSubmitVoidBill"
        Me.xcmdSubmitVoidBill.Size = New System.Drawing.Size(144, 78)
        Me.xcmdSubmitVoidBill.TabIndex = 117
        Me.xcmdSubmitVoidBill.Text = "ยกเลิกใบเสร็จ"
        Me.xcmdSubmitVoidBill.UseVisualStyleBackColor = False
        '
        'xcmdChangeProduct
        '
        Me.xcmdChangeProduct.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdChangeProduct.BackColor = System.Drawing.Color.Transparent
        Me.xcmdChangeProduct.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdChangeProduct.BtnStyle = MyXPButton.emunType.XPStyle.FullColor
        Me.xcmdChangeProduct.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdChangeProduct.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xcmdChangeProduct.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xcmdChangeProduct.ForeColor = System.Drawing.Color.Navy
        Me.xcmdChangeProduct.Image = CType(resources.GetObject("xcmdChangeProduct.Image"), System.Drawing.Image)
        Me.xcmdChangeProduct.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.xcmdChangeProduct.Location = New System.Drawing.Point(313, 19)
        Me.xcmdChangeProduct.Name = "xcmdChangeProduct"
        Me.xcmdChangeProduct.Size = New System.Drawing.Size(144, 78)
        Me.xcmdChangeProduct.TabIndex = 124
        Me.xcmdChangeProduct.Text = "เปลี่ยนสินค้า"
        Me.xcmdChangeProduct.UseVisualStyleBackColor = False
        '
        'grbSearchCompleteTransactionDetail
        '
        Me.grbSearchCompleteTransactionDetail.Controls.Add(Me.cmdKeyBoard)
        Me.grbSearchCompleteTransactionDetail.Controls.Add(Me.chkIncludeVoidTransaction)
        Me.grbSearchCompleteTransactionDetail.Controls.Add(Me.cmdSearchBill)
        Me.grbSearchCompleteTransactionDetail.Controls.Add(Me.dtpBillStartDate)
        Me.grbSearchCompleteTransactionDetail.Controls.Add(Me.optSearchBillByDate)
        Me.grbSearchCompleteTransactionDetail.Controls.Add(Me.lblBillNumberSeparator)
        Me.grbSearchCompleteTransactionDetail.Controls.Add(Me.dtpBillEndDate)
        Me.grbSearchCompleteTransactionDetail.Controls.Add(Me.lblToDate)
        Me.grbSearchCompleteTransactionDetail.Controls.Add(Me.cmdSelectBill)
        Me.grbSearchCompleteTransactionDetail.Controls.Add(Me.lvwBillNumber)
        Me.grbSearchCompleteTransactionDetail.Controls.Add(Me.cboBillFrontPart)
        Me.grbSearchCompleteTransactionDetail.Controls.Add(Me.optSearchBillByBillNumber)
        Me.grbSearchCompleteTransactionDetail.Controls.Add(Me.txtBillReferenceNo)
        Me.grbSearchCompleteTransactionDetail.Controls.Add(Me.grbNumberKeyPad)
        Me.grbSearchCompleteTransactionDetail.Controls.Add(Me.txtBillRearPart)
        Me.grbSearchCompleteTransactionDetail.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.grbSearchCompleteTransactionDetail.Location = New System.Drawing.Point(5, 96)
        Me.grbSearchCompleteTransactionDetail.Name = "grbSearchCompleteTransactionDetail"
        Me.grbSearchCompleteTransactionDetail.Size = New System.Drawing.Size(484, 563)
        Me.grbSearchCompleteTransactionDetail.TabIndex = 1
        Me.grbSearchCompleteTransactionDetail.TabStop = False
        Me.grbSearchCompleteTransactionDetail.Text = "ค้นหาใบเสร็จที่ต้องการ"
        '
        'cmdKeyBoard
        '
        Me.cmdKeyBoard.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdKeyBoard.BackColor = System.Drawing.Color.Transparent
        Me.cmdKeyBoard.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdKeyBoard.BtnStyle = MyXPButton.emunType.XPStyle.Flat
        Me.cmdKeyBoard.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.cmdKeyBoard.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.cmdKeyBoard.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdKeyBoard.ForeColor = System.Drawing.Color.Navy
        Me.cmdKeyBoard.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdKeyBoard.Location = New System.Drawing.Point(427, 127)
        Me.cmdKeyBoard.Name = "cmdKeyBoard"
        Me.cmdKeyBoard.Size = New System.Drawing.Size(48, 43)
        Me.cmdKeyBoard.TabIndex = 109
        Me.cmdKeyBoard.Text = "..."
        Me.cmdKeyBoard.UseVisualStyleBackColor = False
        '
        'chkIncludeVoidTransaction
        '
        Me.chkIncludeVoidTransaction.AutoSize = True
        Me.chkIncludeVoidTransaction.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkIncludeVoidTransaction.ForeColor = System.Drawing.Color.Navy
        Me.chkIncludeVoidTransaction.Location = New System.Drawing.Point(17, 150)
        Me.chkIncludeVoidTransaction.Name = "chkIncludeVoidTransaction"
        Me.chkIncludeVoidTransaction.Size = New System.Drawing.Size(149, 20)
        Me.chkIncludeVoidTransaction.TabIndex = 104
        Me.chkIncludeVoidTransaction.Text = "แสดงใบเสร็จที่ยกเลิก"
        Me.chkIncludeVoidTransaction.UseVisualStyleBackColor = True
        '
        'cmdSearchBill
        '
        Me.cmdSearchBill.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdSearchBill.BackColor = System.Drawing.Color.Transparent
        Me.cmdSearchBill.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdSearchBill.BtnStyle = MyXPButton.emunType.XPStyle.Flat
        Me.cmdSearchBill.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.cmdSearchBill.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.cmdSearchBill.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSearchBill.ForeColor = System.Drawing.Color.Navy
        Me.cmdSearchBill.Image = CType(resources.GetObject("cmdSearchBill.Image"), System.Drawing.Image)
        Me.cmdSearchBill.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdSearchBill.Location = New System.Drawing.Point(193, 127)
        Me.cmdSearchBill.Name = "cmdSearchBill"
        Me.cmdSearchBill.Size = New System.Drawing.Size(204, 43)
        Me.cmdSearchBill.TabIndex = 108
        Me.cmdSearchBill.Text = "แสดงรายการค้นหา"
        Me.cmdSearchBill.UseVisualStyleBackColor = False
        '
        'dtpBillStartDate
        '
        Me.dtpBillStartDate.CalendarFont = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.dtpBillStartDate.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.dtpBillStartDate.Location = New System.Drawing.Point(193, 27)
        Me.dtpBillStartDate.Name = "dtpBillStartDate"
        Me.dtpBillStartDate.Size = New System.Drawing.Size(282, 27)
        Me.dtpBillStartDate.TabIndex = 106
        '
        'optSearchBillByDate
        '
        Me.optSearchBillByDate.AutoSize = True
        Me.optSearchBillByDate.BackColor = System.Drawing.Color.Transparent
        Me.optSearchBillByDate.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.optSearchBillByDate.ForeColor = System.Drawing.Color.Navy
        Me.optSearchBillByDate.Location = New System.Drawing.Point(17, 25)
        Me.optSearchBillByDate.Name = "optSearchBillByDate"
        Me.optSearchBillByDate.Size = New System.Drawing.Size(120, 23)
        Me.optSearchBillByDate.TabIndex = 105
        Me.optSearchBillByDate.TabStop = True
        Me.optSearchBillByDate.Text = "ค้นหาจากวันที่"
        Me.optSearchBillByDate.UseVisualStyleBackColor = False
        '
        'cmdSelectBill
        '
        Me.cmdSelectBill.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdSelectBill.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdSelectBill.BtnStyle = MyXPButton.emunType.XPStyle.Flat
        Me.cmdSelectBill.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.cmdSelectBill.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.cmdSelectBill.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cmdSelectBill.ForeColor = System.Drawing.Color.Navy
        Me.cmdSelectBill.Location = New System.Drawing.Point(193, 516)
        Me.cmdSelectBill.Name = "cmdSelectBill"
        Me.cmdSelectBill.Size = New System.Drawing.Size(146, 41)
        Me.cmdSelectBill.TabIndex = 6
        Me.cmdSelectBill.Text = "เลือกใบเสร็จ"
        '
        'optSearchBillByBillNumber
        '
        Me.optSearchBillByBillNumber.AutoSize = True
        Me.optSearchBillByBillNumber.BackColor = System.Drawing.Color.Transparent
        Me.optSearchBillByBillNumber.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.optSearchBillByBillNumber.ForeColor = System.Drawing.Color.Navy
        Me.optSearchBillByBillNumber.Location = New System.Drawing.Point(17, 93)
        Me.optSearchBillByBillNumber.Name = "optSearchBillByBillNumber"
        Me.optSearchBillByBillNumber.Size = New System.Drawing.Size(171, 23)
        Me.optSearchBillByBillNumber.TabIndex = 104
        Me.optSearchBillByBillNumber.TabStop = True
        Me.optSearchBillByBillNumber.Text = "ค้นหาจากเลขที่อ้างอิง"
        Me.optSearchBillByBillNumber.UseVisualStyleBackColor = False
        '
        'txtBillReferenceNo
        '
        Me.txtBillReferenceNo.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.txtBillReferenceNo.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtBillReferenceNo.Location = New System.Drawing.Point(193, 93)
        Me.txtBillReferenceNo.MaxLength = 30
        Me.txtBillReferenceNo.Name = "txtBillReferenceNo"
        Me.txtBillReferenceNo.Size = New System.Drawing.Size(282, 27)
        Me.txtBillReferenceNo.TabIndex = 107
        '
        'grbNumberKeyPad
        '
        Me.grbNumberKeyPad.Controls.Add(Me.xcmdHide)
        Me.grbNumberKeyPad.Controls.Add(Me.xcmdKeypadClear)
        Me.grbNumberKeyPad.Controls.Add(Me.xcmdKeypadBack)
        Me.grbNumberKeyPad.Controls.Add(Me.xcmdZero)
        Me.grbNumberKeyPad.Controls.Add(Me.xcmdKeypadOk)
        Me.grbNumberKeyPad.Controls.Add(Me.xcmdFive)
        Me.grbNumberKeyPad.Controls.Add(Me.xcmdThree)
        Me.grbNumberKeyPad.Controls.Add(Me.xcmdFour)
        Me.grbNumberKeyPad.Controls.Add(Me.xcmdTwo)
        Me.grbNumberKeyPad.Controls.Add(Me.xcmdNine)
        Me.grbNumberKeyPad.Controls.Add(Me.xcmdOne)
        Me.grbNumberKeyPad.Controls.Add(Me.xcmdEight)
        Me.grbNumberKeyPad.Controls.Add(Me.xcmdSix)
        Me.grbNumberKeyPad.Controls.Add(Me.xcmdSeven)
        Me.grbNumberKeyPad.Location = New System.Drawing.Point(254, 120)
        Me.grbNumberKeyPad.Name = "grbNumberKeyPad"
        Me.grbNumberKeyPad.Size = New System.Drawing.Size(224, 226)
        Me.grbNumberKeyPad.TabIndex = 110
        Me.grbNumberKeyPad.TabStop = False
        '
        'xcmdHide
        '
        Me.xcmdHide.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdHide.BackColor = System.Drawing.Color.Transparent
        Me.xcmdHide.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdHide.BtnStyle = MyXPButton.emunType.XPStyle.FullColor
        Me.xcmdHide.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdHide.ButtonColorB = System.Drawing.Color.LightSteelBlue
        Me.xcmdHide.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xcmdHide.ForeColor = System.Drawing.Color.Navy
        Me.xcmdHide.Location = New System.Drawing.Point(164, 11)
        Me.xcmdHide.Name = "xcmdHide"
        Me.xcmdHide.Size = New System.Drawing.Size(52, 52)
        Me.xcmdHide.TabIndex = 50
        Me.xcmdHide.Text = "H"
        Me.xcmdHide.UseVisualStyleBackColor = False
        '
        'xcmdKeypadClear
        '
        Me.xcmdKeypadClear.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdKeypadClear.BackColor = System.Drawing.Color.Transparent
        Me.xcmdKeypadClear.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdKeypadClear.BtnStyle = MyXPButton.emunType.XPStyle.FullColor
        Me.xcmdKeypadClear.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdKeypadClear.ButtonColorB = System.Drawing.Color.LightSteelBlue
        Me.xcmdKeypadClear.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xcmdKeypadClear.ForeColor = System.Drawing.Color.Navy
        Me.xcmdKeypadClear.Location = New System.Drawing.Point(164, 63)
        Me.xcmdKeypadClear.Name = "xcmdKeypadClear"
        Me.xcmdKeypadClear.Size = New System.Drawing.Size(52, 52)
        Me.xcmdKeypadClear.TabIndex = 44
        Me.xcmdKeypadClear.Text = "C"
        Me.xcmdKeypadClear.UseVisualStyleBackColor = False
        '
        'xcmdKeypadBack
        '
        Me.xcmdKeypadBack.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdKeypadBack.BackColor = System.Drawing.Color.Transparent
        Me.xcmdKeypadBack.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdKeypadBack.BtnStyle = MyXPButton.emunType.XPStyle.FullColor
        Me.xcmdKeypadBack.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdKeypadBack.ButtonColorB = System.Drawing.Color.LightSteelBlue
        Me.xcmdKeypadBack.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xcmdKeypadBack.ForeColor = System.Drawing.Color.Navy
        Me.xcmdKeypadBack.Location = New System.Drawing.Point(9, 167)
        Me.xcmdKeypadBack.Name = "xcmdKeypadBack"
        Me.xcmdKeypadBack.Size = New System.Drawing.Size(50, 52)
        Me.xcmdKeypadBack.TabIndex = 45
        Me.xcmdKeypadBack.Text = "<<"
        Me.xcmdKeypadBack.UseVisualStyleBackColor = False
        '
        'xcmdZero
        '
        Me.xcmdZero.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdZero.BackColor = System.Drawing.Color.Transparent
        Me.xcmdZero.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdZero.BtnStyle = MyXPButton.emunType.XPStyle.FullColor
        Me.xcmdZero.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdZero.ButtonColorB = System.Drawing.Color.LightSteelBlue
        Me.xcmdZero.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xcmdZero.ForeColor = System.Drawing.Color.Navy
        Me.xcmdZero.Location = New System.Drawing.Point(164, 115)
        Me.xcmdZero.Name = "xcmdZero"
        Me.xcmdZero.Size = New System.Drawing.Size(52, 52)
        Me.xcmdZero.TabIndex = 46
        Me.xcmdZero.Text = "0"
        Me.xcmdZero.UseVisualStyleBackColor = False
        '
        'xcmdKeypadOk
        '
        Me.xcmdKeypadOk.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdKeypadOk.BackColor = System.Drawing.Color.Transparent
        Me.xcmdKeypadOk.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdKeypadOk.BtnStyle = MyXPButton.emunType.XPStyle.FullColor
        Me.xcmdKeypadOk.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdKeypadOk.ButtonColorB = System.Drawing.Color.LightSteelBlue
        Me.xcmdKeypadOk.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold)
        Me.xcmdKeypadOk.ForeColor = System.Drawing.Color.Navy
        Me.xcmdKeypadOk.Location = New System.Drawing.Point(59, 167)
        Me.xcmdKeypadOk.Name = "xcmdKeypadOk"
        Me.xcmdKeypadOk.Size = New System.Drawing.Size(157, 52)
        Me.xcmdKeypadOk.TabIndex = 4
        Me.xcmdKeypadOk.Text = "ตกลง"
        Me.xcmdKeypadOk.UseVisualStyleBackColor = False
        '
        'xcmdFive
        '
        Me.xcmdFive.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdFive.BackColor = System.Drawing.Color.Transparent
        Me.xcmdFive.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdFive.BtnStyle = MyXPButton.emunType.XPStyle.FullColor
        Me.xcmdFive.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdFive.ButtonColorB = System.Drawing.Color.LightSteelBlue
        Me.xcmdFive.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xcmdFive.ForeColor = System.Drawing.Color.Navy
        Me.xcmdFive.Location = New System.Drawing.Point(59, 63)
        Me.xcmdFive.Name = "xcmdFive"
        Me.xcmdFive.Size = New System.Drawing.Size(52, 52)
        Me.xcmdFive.TabIndex = 49
        Me.xcmdFive.Text = "5"
        Me.xcmdFive.UseVisualStyleBackColor = False
        '
        'xcmdThree
        '
        Me.xcmdThree.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdThree.BackColor = System.Drawing.Color.Transparent
        Me.xcmdThree.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdThree.BtnStyle = MyXPButton.emunType.XPStyle.FullColor
        Me.xcmdThree.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdThree.ButtonColorB = System.Drawing.Color.LightSteelBlue
        Me.xcmdThree.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xcmdThree.ForeColor = System.Drawing.Color.Navy
        Me.xcmdThree.Location = New System.Drawing.Point(111, 115)
        Me.xcmdThree.Name = "xcmdThree"
        Me.xcmdThree.Size = New System.Drawing.Size(52, 52)
        Me.xcmdThree.TabIndex = 47
        Me.xcmdThree.Text = "3"
        Me.xcmdThree.UseVisualStyleBackColor = False
        '
        'xcmdFour
        '
        Me.xcmdFour.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdFour.BackColor = System.Drawing.Color.Transparent
        Me.xcmdFour.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdFour.BtnStyle = MyXPButton.emunType.XPStyle.FullColor
        Me.xcmdFour.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdFour.ButtonColorB = System.Drawing.Color.LightSteelBlue
        Me.xcmdFour.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xcmdFour.ForeColor = System.Drawing.Color.Navy
        Me.xcmdFour.Location = New System.Drawing.Point(6, 63)
        Me.xcmdFour.Name = "xcmdFour"
        Me.xcmdFour.Size = New System.Drawing.Size(52, 52)
        Me.xcmdFour.TabIndex = 48
        Me.xcmdFour.Text = "4"
        Me.xcmdFour.UseVisualStyleBackColor = False
        '
        'xcmdTwo
        '
        Me.xcmdTwo.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdTwo.BackColor = System.Drawing.Color.Transparent
        Me.xcmdTwo.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdTwo.BtnStyle = MyXPButton.emunType.XPStyle.FullColor
        Me.xcmdTwo.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdTwo.ButtonColorB = System.Drawing.Color.LightSteelBlue
        Me.xcmdTwo.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xcmdTwo.ForeColor = System.Drawing.Color.Navy
        Me.xcmdTwo.Location = New System.Drawing.Point(59, 115)
        Me.xcmdTwo.Name = "xcmdTwo"
        Me.xcmdTwo.Size = New System.Drawing.Size(52, 52)
        Me.xcmdTwo.TabIndex = 40
        Me.xcmdTwo.Text = "2"
        Me.xcmdTwo.UseVisualStyleBackColor = False
        '
        'xcmdNine
        '
        Me.xcmdNine.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdNine.BackColor = System.Drawing.Color.Transparent
        Me.xcmdNine.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdNine.BtnStyle = MyXPButton.emunType.XPStyle.FullColor
        Me.xcmdNine.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdNine.ButtonColorB = System.Drawing.Color.LightSteelBlue
        Me.xcmdNine.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xcmdNine.ForeColor = System.Drawing.Color.Navy
        Me.xcmdNine.Location = New System.Drawing.Point(111, 11)
        Me.xcmdNine.Name = "xcmdNine"
        Me.xcmdNine.Size = New System.Drawing.Size(52, 52)
        Me.xcmdNine.TabIndex = 38
        Me.xcmdNine.Text = "9"
        Me.xcmdNine.UseVisualStyleBackColor = False
        '
        'xcmdOne
        '
        Me.xcmdOne.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdOne.BackColor = System.Drawing.Color.Transparent
        Me.xcmdOne.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdOne.BtnStyle = MyXPButton.emunType.XPStyle.FullColor
        Me.xcmdOne.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdOne.ButtonColorB = System.Drawing.Color.LightSteelBlue
        Me.xcmdOne.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xcmdOne.ForeColor = System.Drawing.Color.Navy
        Me.xcmdOne.Location = New System.Drawing.Point(7, 115)
        Me.xcmdOne.Name = "xcmdOne"
        Me.xcmdOne.Size = New System.Drawing.Size(52, 52)
        Me.xcmdOne.TabIndex = 39
        Me.xcmdOne.Text = "1"
        Me.xcmdOne.UseVisualStyleBackColor = False
        '
        'xcmdEight
        '
        Me.xcmdEight.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdEight.BackColor = System.Drawing.Color.Transparent
        Me.xcmdEight.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdEight.BtnStyle = MyXPButton.emunType.XPStyle.FullColor
        Me.xcmdEight.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdEight.ButtonColorB = System.Drawing.Color.LightSteelBlue
        Me.xcmdEight.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xcmdEight.ForeColor = System.Drawing.Color.Navy
        Me.xcmdEight.Location = New System.Drawing.Point(59, 11)
        Me.xcmdEight.Name = "xcmdEight"
        Me.xcmdEight.Size = New System.Drawing.Size(52, 52)
        Me.xcmdEight.TabIndex = 43
        Me.xcmdEight.Text = "8"
        Me.xcmdEight.UseVisualStyleBackColor = False
        '
        'xcmdSix
        '
        Me.xcmdSix.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdSix.BackColor = System.Drawing.Color.Transparent
        Me.xcmdSix.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdSix.BtnStyle = MyXPButton.emunType.XPStyle.FullColor
        Me.xcmdSix.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdSix.ButtonColorB = System.Drawing.Color.LightSteelBlue
        Me.xcmdSix.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xcmdSix.ForeColor = System.Drawing.Color.Navy
        Me.xcmdSix.Location = New System.Drawing.Point(111, 63)
        Me.xcmdSix.Name = "xcmdSix"
        Me.xcmdSix.Size = New System.Drawing.Size(52, 52)
        Me.xcmdSix.TabIndex = 41
        Me.xcmdSix.Text = "6"
        Me.xcmdSix.UseVisualStyleBackColor = False
        '
        'xcmdSeven
        '
        Me.xcmdSeven.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdSeven.BackColor = System.Drawing.Color.Transparent
        Me.xcmdSeven.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdSeven.BtnStyle = MyXPButton.emunType.XPStyle.FullColor
        Me.xcmdSeven.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdSeven.ButtonColorB = System.Drawing.Color.LightSteelBlue
        Me.xcmdSeven.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xcmdSeven.ForeColor = System.Drawing.Color.Navy
        Me.xcmdSeven.Location = New System.Drawing.Point(6, 11)
        Me.xcmdSeven.Name = "xcmdSeven"
        Me.xcmdSeven.Size = New System.Drawing.Size(52, 52)
        Me.xcmdSeven.TabIndex = 42
        Me.xcmdSeven.Text = "7"
        Me.xcmdSeven.UseVisualStyleBackColor = False
        '
        'lblReceiptTypeNormal
        '
        Me.lblReceiptTypeNormal.BackColor = System.Drawing.Color.Transparent
        Me.lblReceiptTypeNormal.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblReceiptTypeNormal.ForeColor = System.Drawing.Color.Navy
        Me.lblReceiptTypeNormal.Location = New System.Drawing.Point(115, 73)
        Me.lblReceiptTypeNormal.Name = "lblReceiptTypeNormal"
        Me.lblReceiptTypeNormal.Size = New System.Drawing.Size(275, 24)
        Me.lblReceiptTypeNormal.TabIndex = 76
        Me.lblReceiptTypeNormal.Text = "ใบเสร็จรับเงิน"
        '
        'pnlHeader
        '
        Me.pnlHeader.Border = True
        Me.pnlHeader.BorderColor = System.Drawing.Color.Gray
        Me.pnlHeader.BorderWidth = 1
        Me.pnlHeader.Caption = False
        Me.pnlHeader.CaptionBeginColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(225, Byte), Integer), CType(CType(155, Byte), Integer))
        Me.pnlHeader.CaptionEndColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(165, Byte), Integer), CType(CType(78, Byte), Integer))
        Me.pnlHeader.CaptionGradientDirection = System.Drawing.Drawing2D.LinearGradientMode.Horizontal
        Me.pnlHeader.CaptionHeight = 24
        Me.pnlHeader.CaptionText = "Panel"
        Me.pnlHeader.CaptionTextAlignment = System.Drawing.StringAlignment.Near
        Me.pnlHeader.CaptionTextColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.pnlHeader.Controls.Add(Me.cmdClose)
        Me.pnlHeader.Controls.Add(Me.lblHeader)
        Me.pnlHeader.Controls.Add(Me.picReprintTransaction)
        Me.pnlHeader.Controls.Add(Me.picVoidTransaction)
        Me.pnlHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHeader.Font = New System.Drawing.Font("Arial", 14.0!)
        Me.pnlHeader.GradientDirection = System.Drawing.Drawing2D.LinearGradientMode.Horizontal
        Me.pnlHeader.GradientEnd = System.Drawing.Color.FromArgb(CType(CType(175, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.pnlHeader.GradientStart = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.pnlHeader.IconVisible = False
        Me.pnlHeader.Location = New System.Drawing.Point(0, 0)
        Me.pnlHeader.Name = "pnlHeader"
        Me.pnlHeader.PanelIcon = Nothing
        Me.pnlHeader.Size = New System.Drawing.Size(1002, 67)
        Me.pnlHeader.Style = ExtendedDotNET.Controls.BorderStyle.External
        Me.pnlHeader.TabIndex = 77
        Me.pnlHeader.TextAntialias = True
        '
        'cmdClose
        '
        Me.cmdClose.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdClose.BackColor = System.Drawing.Color.Transparent
        Me.cmdClose.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdClose.BtnStyle = MyXPButton.emunType.XPStyle.Popup
        Me.cmdClose.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.cmdClose.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdClose.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClose.ForeColor = System.Drawing.Color.Maroon
        Me.cmdClose.Location = New System.Drawing.Point(876, 8)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(108, 50)
        Me.cmdClose.TabIndex = 46
        Me.cmdClose.Text = "Close"
        Me.cmdClose.UseVisualStyleBackColor = False
        '
        'lblHeader
        '
        Me.lblHeader.AutoSize = True
        Me.lblHeader.BackColor = System.Drawing.Color.Transparent
        Me.lblHeader.Font = New System.Drawing.Font("Browallia New", 21.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblHeader.ForeColor = System.Drawing.Color.Navy
        Me.lblHeader.Location = New System.Drawing.Point(100, 14)
        Me.lblHeader.Name = "lblHeader"
        Me.lblHeader.Size = New System.Drawing.Size(270, 38)
        Me.lblHeader.TabIndex = 3
        Me.lblHeader.Text = "การยกเลิกใบเสร็จ (Void Bill)"
        '
        'picReprintTransaction
        '
        Me.picReprintTransaction.BackColor = System.Drawing.Color.Transparent
        Me.picReprintTransaction.Image = CType(resources.GetObject("picReprintTransaction.Image"), System.Drawing.Image)
        Me.picReprintTransaction.Location = New System.Drawing.Point(24, 8)
        Me.picReprintTransaction.Name = "picReprintTransaction"
        Me.picReprintTransaction.Size = New System.Drawing.Size(51, 50)
        Me.picReprintTransaction.TabIndex = 48
        Me.picReprintTransaction.TabStop = False
        '
        'picVoidTransaction
        '
        Me.picVoidTransaction.BackColor = System.Drawing.Color.Transparent
        Me.picVoidTransaction.Image = CType(resources.GetObject("picVoidTransaction.Image"), System.Drawing.Image)
        Me.picVoidTransaction.Location = New System.Drawing.Point(24, 8)
        Me.picVoidTransaction.Name = "picVoidTransaction"
        Me.picVoidTransaction.Size = New System.Drawing.Size(51, 50)
        Me.picVoidTransaction.TabIndex = 47
        Me.picVoidTransaction.TabStop = False
        '
        'cboReceiptType
        '
        Me.cboReceiptType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboReceiptType.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cboReceiptType.FormattingEnabled = True
        Me.cboReceiptType.Location = New System.Drawing.Point(118, 73)
        Me.cboReceiptType.Name = "cboReceiptType"
        Me.cboReceiptType.Size = New System.Drawing.Size(272, 21)
        Me.cboReceiptType.TabIndex = 103
        '
        'lblReceiptType
        '
        Me.lblReceiptType.AutoSize = True
        Me.lblReceiptType.BackColor = System.Drawing.Color.Transparent
        Me.lblReceiptType.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblReceiptType.ForeColor = System.Drawing.Color.Navy
        Me.lblReceiptType.Location = New System.Drawing.Point(23, 73)
        Me.lblReceiptType.Name = "lblReceiptType"
        Me.lblReceiptType.Size = New System.Drawing.Size(92, 19)
        Me.lblReceiptType.TabIndex = 102
        Me.lblReceiptType.Text = "ค้นหาจาก :"
        Me.lblReceiptType.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'frmDisplayCompleteTransactionDetail
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.Lavender
        Me.ClientSize = New System.Drawing.Size(1002, 671)
        Me.Controls.Add(Me.grbDisplayTransactionDetail)
        Me.Controls.Add(Me.pnlHeader)
        Me.Controls.Add(Me.grbSearchCompleteTransactionDetail)
        Me.Controls.Add(Me.lblReceiptType)
        Me.Controls.Add(Me.lblReceiptTypeNormal)
        Me.Controls.Add(Me.cboReceiptType)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDisplayCompleteTransactionDetail"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Display Complete Transaction Detail"
        Me.grbDisplayTransactionDetail.ResumeLayout(False)
        Me.grbDisplayTransactionDetail.PerformLayout()
        Me.grbSearchCompleteTransactionDetail.ResumeLayout(False)
        Me.grbSearchCompleteTransactionDetail.PerformLayout()
        Me.grbNumberKeyPad.ResumeLayout(False)
        Me.pnlHeader.ResumeLayout(False)
        Me.pnlHeader.PerformLayout()
        CType(Me.picReprintTransaction, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picVoidTransaction, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
