' Lets a point-of-sale user browse completed transactions and pick one to reprint, void, clone or
' change products, depending on the mode given to the constructor. The constructor stores that
' mode, the authorization data and the global-variable object, then runs control setup. It then
' scales the form, its two group boxes and both list views to the screen resolution before showing
' or hiding the print checkboxes and mode pictures. The chosen transaction is held in the sel*
' fields and flags, which callers read through the read-only properties.
Imports POSTypeClass
Imports ExtendedDotNET.Controls.Panels
Imports MyXPButton
Imports FrontUtil.clsUtilData

Partial Class frmDisplayCompleteTransactionDetail
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Components are released only on an explicit Dispose, not from the finalizer, and only
        ' when the designer created a container.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call runs on every path, so the form's own resources are released even when
        ' there is no components container.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblToDate As System.Windows.Forms.Label
    Friend WithEvents chdVoidBillNumber As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdVoidStatus As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdVoidProductName As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdVoidAmount As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdVoidPricePerUnit As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdTotalPrice As System.Windows.Forms.ColumnHeader
    Friend WithEvents grbDisplayTransactionDetail As System.Windows.Forms.GroupBox
    Friend WithEvents grbSearchCompleteTransactionDetail As System.Windows.Forms.GroupBox

    Friend WithEvents dtpBillEndDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents cboBillFrontPart As System.Windows.Forms.ComboBox
    Private WithEvents cmdClose As MyXPButton.MyXPButton
    Private WithEvents xcmdSubmitVoidBill As MyXPButton.MyXPButton
    Private WithEvents xcmdReprintBill As MyXPButton.MyXPButton
    Private WithEvents xcmdCloneTransaction As MyXPButton.MyXPButton

    Friend WithEvents cmdKeyBoard As MyXPButton.MyXPButton
    ''' <summary>
    ''' The on-screen numeric keypad's buttons are declared Private WithEvents, so their events can
    ''' be handled only inside this class.
    ''' </summary>
    Friend WithEvents grbNumberKeyPad As System.Windows.Forms.GroupBox
    Private WithEvents xcmdKeypadClear As MyXPButton.MyXPButton
    Private WithEvents xcmdKeypadBack As MyXPButton.MyXPButton
    Private WithEvents xcmdZero As MyXPButton.MyXPButton
    Private WithEvents xcmdKeypadOk As MyXPButton.MyXPButton
    Private WithEvents xcmdFive As MyXPButton.MyXPButton
    Private WithEvents xcmdThree As MyXPButton.MyXPButton
    Private WithEvents xcmdFour As MyXPButton.MyXPButton
    Private WithEvents xcmdTwo As MyXPButton.MyXPButton
    Private WithEvents xcmdNine As MyXPButton.MyXPButton
    Private WithEvents xcmdOne As MyXPButton.MyXPButton
    Private WithEvents xcmdEight As MyXPButton.MyXPButton
    Private WithEvents xcmdSix As MyXPButton.MyXPButton
    Private WithEvents xcmdSeven As MyXPButton.MyXPButton
    Private WithEvents xcmdHide As MyXPButton.MyXPButton

    Private txtTarget As TextBox
#Region "Variable"

    'ประกาศค่าคงที่สำหรับใช้ใน จอ Complete Transaction เพิ่ม Combo box ในการเลือกประเภท Receipt/ Bill / Tax Invoice
    Private Const FORM_WIDTH As Integer = 1008

    ''' <summary>
    ''' These are design-time dimensions, not the final size; the constructor passes them to
    ''' AdjustSizeByScreenResolution and assigns the scaled result to Me.Size.
    ''' </summary>
    Private Const FORM_HEIGHT As Integer = 703

    ''' <summary>
    ''' Numbering restarts at 1 in each constant group, so one value has a different meaning per
    ''' group: for example, 2 is PAIDTIME here, AMOUNT in the next group and CMAMOUNT in the last.
    ''' Constants from different groups must not be mixed.
    ''' </summary>
    Private Const POSITION_RECEIPTNO As Integer = 1
    Private Const POSITION_PAIDTIME As Integer = 2
    Private Const POSITION_TABLENAME As Integer = 3
    Private Const POSITION_TRANSID As Integer = 4
    Private Const POSITION_COMID As Integer = 5
    Private Const POSITION_SHOPID As Integer = 6

    Private Const POSITION_PRODUCTNAME As Integer = 1
    Private Const POSITION_AMOUNT As Integer = 2
    Private Const POSITION_PRICEPERUNIT As Integer = 3
    Private Const POSITION_TOTALPRICE As Integer = 4
    Private Const POSITION_ORDERID As Integer = 5
    Private Const POSITION_ORDERSTATUSID As Integer = 6
    Private Const POSITION_SALEPRICE As Integer = 7
    Private Const POSITION_VATTYPE As Integer = 8


    Private Const POSITION_CMDETAIL As Integer = 1
    Private Const POSITION_CMAMOUNT As Integer = 2

    ''' <summary>
    ''' These selection fields back the read-only properties below. SelectTransactionID,
    ''' SelectComputerID and SelectReceiptNo return them directly.
    ''' </summary>
    Private selTransID As Integer
    Private selComID As Integer
    Private selTransactionStatus As Integer
    Private selTransShopID As Integer
    Private selReceiptNo As String
    Private selSaleMode As Integer
    Private selReceiptIndex As Integer
    Private dtSearchTransaction As DataTable 'transaction list table
    Private dtSelectedBillDetail As DataTable 'keep selected transaction detail (1 bill)

    ''' <summary>
    ''' Dim at class level declares a private field, just like the Private declarations above.
    ''' </summary>
    Dim selectSearchReceiptType As PaymentBy
    Dim receiptHeaderType() As PaymentBy
    Dim strOtherPaymentDocType As String

    Private clsVariable As ClassGlobalVariable
    Private _displayFor As DisplayCompleteTransactionFor
    Private _displayAuthorize As Data_POSAuthorize
    Private _hasSelectTransaction As Boolean
    Private _alreadySubmitCloneOrder As Boolean

#End Region

#Region "Enum"


#End Region

#Region "Read Only Property"

    ''' <summary>
    ''' These properties expose the selection state without setters, so the form's own code must
    ''' update the backing fields.
    ''' </summary>
    Public ReadOnly Property HasSelectTransaction() As Boolean
        Get
            Return _hasSelectTransaction
        End Get
    End Property
    Public ReadOnly Property SelectTransactionID() As Int32
        Get
            Return selTransID
        End Get
    End Property
    Public ReadOnly Property SelectComputerID() As Int32
        Get
            Return selComID
        End Get
    End Property
    Public ReadOnly Property SelectReceiptNo() As String
        Get
            Return selReceiptNo
        End Get
    End Property
    Public ReadOnly Property AlreadySubmitCloneOrder() As Boolean
        Get
            Return _alreadySubmitCloneOrder
        End Get
    End Property

    Private _cloneToSaleMode As Int32
    ''' <summary>
    ''' This is the only read/write property here. The constructor never sets it, so it stays 0
    ''' until a caller or other form code assigns it.
    ''' </summary>
    Public Property CloneToSaleMode() As Int32
        Get
            Return _cloneToSaleMode
        End Get
        Set(ByVal value As Int32)
            _cloneToSaleMode = value
        End Set
    End Property

#End Region

#Region "Constructor"
    Public Sub New(ByVal clsGlobal As ClassGlobalVariable, ByVal displayTransFor As DisplayCompleteTransactionFor, ByVal displayAuthorize As Data_POSAuthorize)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' The mode, authorization and globals are stored before SetControlPropertyInForm runs, so
        ' they are already available when it executes.
        _displayFor = displayTransFor
        _displayAuthorize = displayAuthorize
        clsVariable = clsGlobal
        Call SetControlPropertyInForm() 'กำหนดการแสดงผลของ Control ใน Form 
        ' The form size is set before any control is scaled. The form and each group box go to
        ' AdjustControlByScreenResolution in separate calls, and each list view gets its own
        ' column-width pass.
        Dim sizeForm As New Size(FORM_WIDTH, FORM_HEIGHT)
        Me.Size = clsAdjustFormAndControl.AdjustForm.AdjustSizeByScreenResolution(sizeForm)
        clsAdjustFormAndControl.AdjustForm.AdjustControlByScreenResolution(Me)
        clsAdjustFormAndControl.AdjustForm.AdjustControlByScreenResolution(Me.grbDisplayTransactionDetail)
        clsAdjustFormAndControl.AdjustForm.AdjustControlByScreenResolution(Me.grbSearchCompleteTransactionDetail)
        clsAdjustFormAndControl.AdjustForm.AdjustColumnInListviewByScreenResolution(Me.lvwBillNumber)
        clsAdjustFormAndControl.AdjustForm.AdjustColumnInListviewByScreenResolution(Me.lvwShowBillDetail)

        ' Each mode sets its own checkbox visibility. An enum value not listed here leaves every
        ' control as the designer and SetControlPropertyInForm left it.
        Select Case displayTransFor
            Case DisplayCompleteTransactionFor.ForReprint

                Me.chkPrintVoidReceipt.Visible = False

                ' The small-receipt option always starts unchecked. It is shown only when the shop
                ' property CanCustomReceiptSelectPrinter equals exactly 1.
                Me.chkPrintInSmallReceipt.Checked = False
                If POSShopProperty.Item("CanCustomReceiptSelectPrinter") = 1 Then
                    Me.chkPrintInSmallReceipt.Visible = True
                Else
                    Me.chkPrintInSmallReceipt.Visible = False
                End If

                Me.chkAlreadyPrintCloneOrder.Visible = False
                Me.picReprintTransaction.Visible = True
                Me.picVoidTransaction.Visible = False

            Case DisplayCompleteTransactionFor.ForVoid

                Me.chkPrintInSmallReceipt.Visible = False
                ' The checkbox's Checked value decides whether a void receipt is printed, and
                ' Visible decides whether the user can change it. Option 1 gives hidden and
                ' checked, option 2 gives hidden and unchecked. Any other value leaves the
                ' checkbox untouched.
                Select Case POSComputerProperty.Item("PrintVoidBillOption")
                    Case 0  'มีการสอบถาม
                        Me.chkPrintVoidReceipt.Visible = True
                        Me.chkPrintVoidReceipt.Checked = True
                    Case 1  'Print อัตโนมัติ
                        Me.chkPrintVoidReceipt.Visible = False
                        Me.chkPrintVoidReceipt.Checked = True   'เครื่องหมายถูกจะติดอัตโนมัติ
                    Case 2
                        Me.chkPrintVoidReceipt.Visible = False
                        Me.chkPrintVoidReceipt.Checked = False
                End Select

                Me.chkAlreadyPrintCloneOrder.Visible = False

                Me.picReprintTransaction.Visible = False
                Me.picVoidTransaction.Visible = True

            Case DisplayCompleteTransactionFor.ForCloneTransaction

                Me.chkPrintVoidReceipt.Visible = False
                Me.chkPrintInSmallReceipt.Visible = False
                Me.chkAlreadyPrintCloneOrder.Visible = False
                ' The clone option is checked by default. It is shown only when PrintToKitchen is
                ' non-zero, so with kitchen printing off it stays hidden but checked.
                Me.chkAlreadyPrintCloneOrder.Checked = True
                If POSComputerProperty.Item("PrintToKitchen") <> 0 Then
                    Me.chkAlreadyPrintCloneOrder.Visible = True
                End If

                Me.picReprintTransaction.Visible = True
                Me.picVoidTransaction.Visible = False

            ' Change-product mode shows the same controls as clone mode, except the clone-order
            ' checkbox is never shown, even though it is checked.
            Case DisplayCompleteTransactionFor.ForChangeProduct
                Me.chkPrintVoidReceipt.Visible = False
                Me.chkPrintInSmallReceipt.Visible = False
                Me.chkAlreadyPrintCloneOrder.Visible = False
                Me.chkAlreadyPrintCloneOrder.Checked = True

                ' picReprintTransaction is shown in every listed mode except void, which alone
                ' shows picVoidTransaction.
                Me.picReprintTransaction.Visible = True
                Me.picVoidTransaction.Visible = False
        End Select

    End Sub

#End Region

End Class
