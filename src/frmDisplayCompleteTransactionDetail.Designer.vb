Partial Class frmDisplayCompleteTransactionDetail
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblBillNumberSeparator As System.Windows.Forms.Label
    Friend WithEvents txtBillRearPart As System.Windows.Forms.TextBox
    Friend WithEvents lvwBillNumber As System.Windows.Forms.ListView
    Friend WithEvents lvwShowBillDetail As System.Windows.Forms.ListView
    Friend WithEvents chkPrintInSmallReceipt As System.Windows.Forms.CheckBox
    Friend WithEvents xcmdChangeProduct As MyXPButton.MyXPButton
    Friend WithEvents lblReceiptTypeNormal As System.Windows.Forms.Label
    Friend WithEvents lvwCMDetail As System.Windows.Forms.ListView
    Friend WithEvents chdCMDetailNo As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdCMDetail As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdCMAmount As System.Windows.Forms.ColumnHeader
    Friend WithEvents cmdSelectBill As MyXPButton.MyXPButton
    Friend WithEvents chkPrintVoidReceipt As System.Windows.Forms.CheckBox
    Friend WithEvents chdPaidTime As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdTableName As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdNo As System.Windows.Forms.ColumnHeader
    Friend WithEvents pnlHeader As ExtendedDotNET.Controls.Panels.Panel
    Friend WithEvents picVoidTransaction As System.Windows.Forms.PictureBox
    Friend WithEvents chkAlreadyPrintCloneOrder As System.Windows.Forms.CheckBox
    Friend WithEvents lblHeader As System.Windows.Forms.Label
    Friend WithEvents txtPaidTime As System.Windows.Forms.Label
    Friend WithEvents txtCustomerName As System.Windows.Forms.Label
    Friend WithEvents txtReceiptNumber As System.Windows.Forms.Label
    Friend WithEvents lblReceiptNumber As System.Windows.Forms.Label
    Friend WithEvents lblPaidTime As System.Windows.Forms.Label
    Friend WithEvents lblCustomerName As System.Windows.Forms.Label
    Friend WithEvents cmdSearchBill As MyXPButton.MyXPButton
    Friend WithEvents txtBillReferenceNo As System.Windows.Forms.TextBox
    Friend WithEvents dtpBillStartDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents optSearchBillByBillNumber As System.Windows.Forms.RadioButton
    Friend WithEvents optSearchBillByDate As System.Windows.Forms.RadioButton
    Friend WithEvents cboReceiptType As System.Windows.Forms.ComboBox
    Friend WithEvents lblReceiptType As System.Windows.Forms.Label
    Friend WithEvents lblBillPrice As System.Windows.Forms.Label
    Friend WithEvents lblBillTotalPrice As System.Windows.Forms.Label
    Friend WithEvents picReprintTransaction As System.Windows.Forms.PictureBox
    Friend WithEvents chkIncludeVoidTransaction As System.Windows.Forms.CheckBox
End Class
