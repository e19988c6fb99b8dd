' Stand-ins for the devices: the receipt printer (POSPrintReceiptModule), the kitchen printer and
' kitchen display (POSPrintJobOrder, POSOrderProcessSQL's KDS call) and the EDC card terminal
' (SynEDC_PaymentModule, POSPaymentModule, POSPaymentFunction). Each request is written, with its
' arguments, as one line of the device log, and the terminal accepts every void.

''' <summary>
''' The device log: one line per print or terminal request, "Request(arg1, arg2, ...)".
''' </summary>
Public Module PrintLog
    Public FilePath As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "print.log")

    Public Sub Write(ByVal request As String, ByVal ParamArray arguments() As Object)
        Dim texts(arguments.Length - 1) As String
        For i As Integer = 0 To arguments.Length - 1
            texts(i) = CStr(arguments(i))
        Next
        IO.File.AppendAllText(FilePath, request & "(" & String.Join(", ", texts) & ")" & Environment.NewLine)
    End Sub
End Module

Namespace POSPrintReceiptModule
    Public Class POSReceipt
        Public Sub New(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection)
        End Sub

        Public Sub PrintVoidTransactionReceipt(ByVal transID As Integer, ByVal transComID As Integer, ByVal receiptNo As String, ByVal saleMode As Integer, ByVal langID As Integer)
            PrintLog.Write("PrintVoidTransactionReceipt", transID, transComID, receiptNo, saleMode, langID)
        End Sub

        Public Sub RePrintReceiptForAllTransaction(ByVal transID As Integer, ByVal transComID As Integer, ByVal receiptNo As String, ByVal saleMode As Integer, ByVal noOfCopy As Integer, ByVal langID As Integer)
            PrintLog.Write("RePrintReceiptForAllTransaction", transID, transComID, receiptNo, saleMode, noOfCopy, langID)
        End Sub

        Public Sub RePrintTransactionReceipt(ByVal transID As Integer, ByVal transComID As Integer, ByVal receiptNo As String, ByVal saleMode As Integer, ByVal noOfCopy As Integer, ByVal langID As Integer)
            PrintLog.Write("RePrintTransactionReceipt", transID, transComID, receiptNo, saleMode, noOfCopy, langID)
        End Sub
    End Class
End Namespace

Namespace POSPrintJobOrder
    Public Class POSPrintJobOrder
        Public Sub New(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection)
        End Sub

        Public Sub InsertRefreshKDSForDisplayData(ByVal computerID As String, ByVal transactionNo As String, ByVal updateDateTime As String)
            PrintLog.Write("InsertRefreshKDSForDisplayData", computerID, transactionNo, updateDateTime)
        End Sub

        Public Sub RePrintJobOrderFromFront(ByVal transID As Integer, ByVal transComID As Integer, ByVal orderList As String, ByVal tableID As Integer, ByVal tableName As String, _
                                            ByVal noCustomer As Integer, ByVal transactionName As String, ByVal isCancelOrder As Boolean, ByVal staffID As Integer, _
                                            ByVal staffCode As String, ByVal staffFirstName As String, ByVal staffLastName As String, ByVal saleDate As Date, _
                                            ByVal computerID As Integer, ByVal printJobType As Integer, ByVal printerName As String, ByVal isSplitTransaction As Boolean, _
                                            ByVal isReprint As Boolean, ByRef errMsg As String)
            PrintLog.Write("RePrintJobOrderFromFront", transID, transComID, orderList, tableID, tableName, noCustomer, transactionName, isCancelOrder, staffID, _
                           staffCode, staffFirstName, staffLastName, saleDate.ToString("yyyy-MM-dd"), computerID, printJobType, printerName, isSplitTransaction, isReprint)
            errMsg = ""
        End Sub
    End Class
End Namespace

Namespace POSOrderProcessSQL
    Public Class POSOrderProcessSQL
        ''' <summary>
        ''' The kitchen display creates no transaction number, so nothing asks it to refresh.
        ''' </summary>
        Public Shared Sub KDS_VoidOrderProcessDetailForVoidTransaction(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal trans As MySqlTransaction, _
                                                                       ByVal transID As Integer, ByVal transComID As Integer, ByVal processStatus As Integer, _
                                                                       ByVal staffID As Integer, ByVal updateDateTime As String, ByRef createdTransactionNo As String)
            PrintLog.Write("KDS_VoidOrderProcessDetailForVoidTransaction", transID, transComID, processStatus, staffID, updateDateTime)
            createdTransactionNo = ""
        End Sub
    End Class
End Namespace

Namespace SynEDC_PaymentModule
    Public Class SynEDC_Payment
        Public Sub New(ByVal mainWindow As IWin32Window, ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, _
                       ByVal shopID As Integer, ByVal smartCardType As Integer, ByVal isFromEDC As Integer, ByVal profileXMLFile As String)
        End Sub

        Public Function SynEDC_VoidPaymentCommand_V2(ByVal transID As Integer, ByVal transComID As Integer, ByVal shopID As Integer, ByVal receiptNo As String) As Boolean
            PrintLog.Write("SynEDC_VoidPaymentCommand_V2", transID, transComID, shopID, receiptNo)
            Return True
        End Function
    End Class
End Namespace

Namespace POSPaymentModule
    Public Class POSPayment
        Public Sub New(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal isFrontTable As Boolean)
        End Sub

        Public Function VoidPaymentFromOtherEDCType(ByVal transID As Integer, ByVal transComID As Integer, ByVal isFromEDC As Integer, ByRef errMsg As String) As Boolean
            PrintLog.Write("VoidPaymentFromOtherEDCType", transID, transComID, isFromEDC)
            errMsg = ""
            Return True
        End Function
    End Class
End Namespace

Namespace POSPaymentFunction
    Public Class POSPaymentFunction
        Public Function VoidTransactionPayTypeFunction(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, _
                                                       ByVal computerID As Integer, ByVal shopID As Integer, ByVal staffID As Integer, ByVal payTypeFunction As Integer, _
                                                       ByVal receiptNo As String) As Boolean
            PrintLog.Write("VoidTransactionPayTypeFunction", transID, transComID, computerID, shopID, staffID, payTypeFunction, receiptNo)
            Return True
        End Function
    End Class
End Namespace
