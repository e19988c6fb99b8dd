Imports System.IO
Imports POSMySQL.POSControl

''' <summary>
''' Base of the test classes: the test database with its seed rows, the front program's settings,
''' checks, and a script that answers the module's dialogs from a timer, one answer per dialog.
''' </summary>
Public MustInherit Class TestCase
    ''' <summary>
    ''' When POS_TEST_DB is set it replaces the built-in local connection string. CreateDatabase and
    ''' SetUp both read this field, so the one variable moves the whole run to another server.
    ''' </summary>
    Private Shared ReadOnly ConnectionString As String = If(Environment.GetEnvironmentVariable("POS_TEST_DB"), "Server=localhost;Database=posfront_test;Uid=pos;Pwd=pos;SslMode=None")
    ' The sale date of the seeded bills, which are receipts AB032017/<number>.
    Protected Shared ReadOnly SaleDate As Date = #3/10/2017#
    ''' <summary>
    ''' This is the type name of the void screen form, and it is the only form that OnScreen steps
    ''' act on.
    ''' </summary>
    Protected Const SCREEN As String = "frmDisplayCompleteTransactionDetail"
    Protected Const NOT_ALLOWED As String = "ไม่อนุญาตให้แก้ใขบิล"
    Protected Const VOID_BILL As String = "ยกเลิกบิล"
    Protected Const FAILED As String = "ผิดพลาด"
    ''' <summary>
    ''' SetUp opens this connection and TearDown closes it. Exec, Query, Scalar and the module under
    ''' test all use it, so the module reads the rows the tests seed.
    ''' </summary>
    Protected Conn As MySqlConnection
    Protected POSModule As POSReprintAndVoidModule.POSReprintAndVoid

    ''' <summary>
    ''' Runs once before all tests. It recreates the database named in the connection string and
    ''' loads schema.sql from the program folder; SetUp only empties the tables between tests.
    ''' </summary>
    Public Shared Sub CreateDatabase()
        Dim builder As New MySqlConnectionStringBuilder(ConnectionString)
        Dim databaseName As String = builder.Database
        ' Connects with no database selected, because on a first run the named database does not
        ' exist yet.
        builder.Database = ""
        Using conn As New MySqlConnection(builder.ConnectionString)
            conn.Open()
            Call New MySqlCommand("DROP DATABASE IF EXISTS `" & databaseName & "`; CREATE DATABASE `" & databaseName & "`", conn).ExecuteNonQuery()
        End Using
        Using conn As New MySqlConnection(ConnectionString)
            conn.Open()
            ' A second connection with the full string reaches the new database, and MySqlScript
            ' runs the file's statements one after another.
            Call New MySqlScript(conn, File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "schema.sql"))).Execute()
        End Using
    End Sub

    ''' <summary>
    ''' Every test starts from the same state: tables emptied, reference rows seeded, the shared
    ''' clsUtilData settings reset and a new module built. Settings a test needs are set after this
    ''' call, and shared values would otherwise carry over from the previous test.
    ''' </summary>
    Public Sub SetUp()
        Conn = New MySqlConnection(ConnectionString)
        Conn.Open()
        ' Column 0 of SHOW TABLES holds the table name, so every table in the schema is truncated.
        For Each table As DataRow In Query("SHOW TABLES").Rows
            Exec("TRUNCATE TABLE `" & CStr(table(0)) & "`")
        Next
        ' The headers AB, CM and OR give receipt numbers such as AB032017/125, and OR belongs to
        ' shop 1 only. Staff 7 (password 1234) holds Void_Order_Transaction and staff 8 does not,
        ' which the refusal tests depend on. Reason indexes 0 and 1 in the tests select ReasonID 1
        ' and 2.
        Exec("INSERT INTO DocumentType(DocumentTypeID, LangID, ShopID, ComputerID, DocumentTypeHeader) VALUES (8, 1, 0, 0, 'AB'), (33, 1, 0, 0, 'CM'), (20, 1, 1, 0, 'OR');" & _
             "INSERT INTO SaleMode VALUES (1, 0, NULL), (2, 0, '(T)'), (4, 0, NULL);" & _
             "INSERT INTO PayType(TypeID, DisplayName, IsOtherReceipt, IsPrintOtherReceipt) VALUES (1, 'Cash', 0, 0), (2, 'Credit card', 0, 0), (5, 'Credit', 0, 0), (20, 'Coupon', 1, 1);" & _
             "INSERT INTO PaymentTypeMaterialDocument VALUES (20, 20); INSERT INTO CreditCardType VALUES (1, 'VISA');" & _
             "INSERT INTO Products(ProductID, ProductCode, ProductName) VALUES (101, 'P101', 'Coffee'), (102, 'P102', 'Cake');" & _
             "INSERT INTO Staffs VALUES (7, 'S07', 'Somchai', 'Jaidee', SHA2('1234', 256)), (8, 'S08', 'Malee', 'Dee', SHA2('5678', 256));" & _
             "INSERT INTO StaffPermission VALUES (7, 'Void_Order_Transaction');" & _
             "INSERT INTO Reasons VALUES (1, 1, 'Wrong order'), (2, 1, 'Customer left'), (3, 2, 'Other group')")
        ' The property dictionaries are cleared first, so keys a previous test set, such as
        ' PrintVoidBillOption, are gone before the defaults below are written.
        clsUtilData.POSShopProperty.Clear()
        clsUtilData.POSComputerProperty.Clear()
        clsUtilData.POSDefaultComputerProperty.Clear()
        clsUtilData.POSMainProperty.Clear()
        clsUtilData.POSMainProperty("FrontSystemType") = 1
        clsUtilData.POSShopID = 1
        clsUtilData.POSComputerID = 1
        clsUtilData.POSCurrentSessionID = 1
        ' This matches the sale date that AddBill writes, so searches by date find the seeded
        ' bills.
        clsUtilData.POSCurrentDate = SaleDate
        clsUtilData.POSPrintFunction = 0
        clsUtilData.POSFrontProgramFor = 0
        clsUtilData.POSCancelReceiptWhenNewFullTax = False
        clsUtilData.POSDisplayPriceAtProductSetParent = False
        ' Round type 0 makes RoundingPrice return a price unchanged, as RulesTests shows.
        clsUtilData.POSTotalTransactionRoundType = 0
        clsUtilData.POSNoDigitForRoundingDecimal = 2
        ' Limit 0 returns the column layout of OrderTransaction with no rows.
        clsUtilData.dtOrderTransactionField = Query("Select * From OrderTransaction Limit 0")
        clsUtilData.dtPOSPayType = Query("Select TypeID as PayTypeID, IsOtherReceipt, IsPrintOtherReceipt From PayType")
        ' PrintLines reads this log, so deleting it leaves only the prints made by this test.
        ' File.Delete does nothing when the file is absent.
        File.Delete(PrintLog.FilePath)
        POSModule = New POSReprintAndVoidModule.POSReprintAndVoid(New CDBUtil, Conn)
    End Sub

    ''' <summary>
    ''' The runner calls this from Finally, even after a failure. Stopping the timer first keeps a
    ''' leftover script from acting on later forms.
    ''' </summary>
    Public Sub TearDown()
        answerTimer.Stop()
        Conn.Close()
    End Sub

#Region "Database"
    Protected Sub Exec(ByVal sqlStatement As String, ByVal ParamArray values() As Object)
        Using cmd As New MySqlCommand(sqlStatement, Conn)
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Protected Function Query(ByVal sqlStatement As String) As DataTable
        Return New CDBUtil().List(sqlStatement, Conn)
    End Function

    ''' <summary>
    ''' Returns the first column of the first row in the provider's own type, which the numeric
    ''' comparison in AssertEqual absorbs.
    ''' </summary>
    Protected Function Scalar(ByVal sqlStatement As String) As Object
        Return New MySqlCommand(sqlStatement, Conn).ExecuteScalar()
    End Function

    ''' <summary>
    ''' A paid bill AB032017/receiptID of shop 1, computer 1, sold on SaleDate.
    ''' </summary>
    Protected Sub AddBill(ByVal transID As Integer, ByVal receiptID As Integer, Optional ByVal statusID As Integer = 2, Optional ByVal saleMode As Integer = 1, _
                          Optional ByVal docType As Integer = 8, Optional ByVal payPrice As Decimal = 150)
        ' Year 2017, month 3 and the doc type's header make the receipt number, for example
        ' AB032017/125 for docType 8. Queue name and reference follow the transaction (Q1, REF1),
        ' staff 7 is the payer, and payPrice fills both the sale price and the pay price.
        Exec("INSERT INTO OrderTransaction(TransactionID, ComputerID, TransactionStatusID, DocType, ReceiptYear, ReceiptMonth, ReceiptID, ShopID, SaleDate, " & _
             "SessionID, CloseComputerID, PaidStaffID, SaleMode, OpenTime, PaidTime, QueueName, ReferenceNo, ReceiptSalePrice, ReceiptPayPrice) " & _
             "VALUES (@p0, 1, @p1, @p2, 2017, 3, @p3, 1, @p4, 1, 1, 7, @p5, @p4, @p4, @p6, @p7, @p8, @p8)", _
             transID, statusID, docType, receiptID, SaleDate, saleMode, "Q" & transID, "REF" & transID, payPrice)
    End Sub

    ''' <summary>
    ''' An order line with its discount row at the full price.
    ''' </summary>
    Protected Sub AddLine(ByVal transID As Integer, ByVal orderID As Integer, ByVal productID As Integer, ByVal amount As Decimal, ByVal price As Decimal, _
                          Optional ByVal productSetType As Integer = 0)
        ' The discount row carries amount times price in all three amount columns: amount 2 at
        ' price 50 gives 100 in each.
        Exec("INSERT INTO OrderDetail(TransactionID, ComputerID, OrderDetailID, ProductID, Amount, Price, RetailPrice, ProductSetType) VALUES (@p0, 1, @p1, @p2, @p3, @p4, @p4, @p5);" & _
             "INSERT INTO OrderDiscountDetail VALUES (@p0, 1, @p1, @p3 * @p4, @p3 * @p4, @p3 * @p4)", transID, orderID, productID, amount, price, productSetType)
    End Sub

    ''' <summary>
    ''' table selects another pay table with the same columns, and change is stored in ChequeNumber.
    ''' </summary>
    Protected Sub AddPay(ByVal transID As Integer, ByVal payID As Integer, ByVal payTypeID As Integer, ByVal amount As Decimal, Optional ByVal change As String = Nothing, _
                         Optional ByVal table As String = "PayDetail")
        Exec("INSERT INTO " & table & "(PayDetailID, TransactionID, ComputerID, PayTypeID, Amount, ChequeNumber) VALUES (@p0, @p1, 1, @p2, @p3, @p4)", _
             payID, transID, payTypeID, amount, change)
    End Sub

    ''' <summary>
    ''' A missing log means nothing was printed; returning an empty array lets tests assert a length
    ''' of 0.
    ''' </summary>
    Protected Function PrintLines() As String()
        If Not File.Exists(PrintLog.FilePath) Then
            Return New String() {}
        End If
        Return File.ReadAllLines(PrintLog.FilePath)
    End Function
#End Region

#Region "Checks"
    ''' <summary>
    ''' Equal objects pass. Failing that, two numeric values pass when they are equal as Decimal, so
    ''' Integer 5 matches a Long 5 from MySQL and "150.00" matches "150".
    ''' </summary>
    Protected Shared Sub AssertEqual(ByVal expected As Object, ByVal actual As Object, ByVal what As String)
        If Not Equals(expected, actual) AndAlso Not (IsNumeric(expected) AndAlso IsNumeric(actual) AndAlso CDec(expected) = CDec(actual)) Then
            Throw New Exception(what & ": expected <" & Convert.ToString(expected) & "> but was <" & Convert.ToString(actual) & ">")
        End If
    End Sub

    Protected Shared Sub AssertTrue(ByVal condition As Boolean, ByVal what As String)
        If Not condition Then
            Throw New Exception(what)
        End If
    End Sub
#End Region

#Region "Dialogs"
    ''' <summary>
    ''' Holds the script, the first step failure and the time of the last answer, which Tick and
    ''' CheckAnswered share.
    ''' </summary>
    Private steps As New Queue(Of Func(Of Form, Boolean))
    ''' <summary>
    ''' A Windows Forms timer ticks on the UI thread through whatever message loop is running,
    ''' including a modal dialog's. That is how the script reaches forms shown while the module call
    ''' blocks.
    ''' </summary>
    Private WithEvents answerTimer As New Timer With {.Interval = 100}
    Private failure As Exception
    Private waitedSince As Date

    ''' <summary>
    ''' Answers the dialogs that the next call opens: each step is offered the topmost open form
    ''' and returns True once it has answered it. A dialog left unanswered for 10 seconds, or a
    ''' failing step, closes every form and fails the test in CheckAnswered.
    ''' </summary>
    Protected Sub Answer(ByVal ParamArray script() As Func(Of Form, Boolean))
        steps = New Queue(Of Func(Of Form, Boolean))(script)
        failure = Nothing
        waitedSince = Now
        ' Answer must be called before the module call, because that call does not return until
        ' its forms are closed.
        answerTimer.Start()
    End Sub

    ''' <summary>
    ''' Called after the module call returns. A step failure is rethrown as the inner exception, and
    ''' leftover steps mean an expected dialog never opened.
    ''' </summary>
    Protected Sub CheckAnswered()
        answerTimer.Stop()
        If failure IsNot Nothing Then
            Throw New Exception("Dialog script failed", failure)
        End If
        AssertEqual(0, steps.Count, "Dialog answers left unused")
    End Sub

    ''' <summary>
    ''' Acts only on the last entry of OpenForms, the most recently opened form. Once failure is
    ''' set, each tick rethrows it and closes one more form, until no dialog is left and the module
    ''' call returns.
    ''' </summary>
    Private Sub answerTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles answerTimer.Tick
        Dim forms As List(Of Form) = Application.OpenForms.Cast(Of Form)().ToList()
        ' With no form open there is nothing to answer, and the 10-second limit is not checked.
        If forms.Count = 0 Then
            Return
        End If
        Try
            If failure IsNot Nothing Then
                Throw failure
            ElseIf steps.Count > 0 AndAlso steps.Peek()(forms.Last()) Then
                steps.Dequeue()
                waitedSince = Now
            ElseIf (Now - waitedSince).TotalSeconds > 10 Then
                Throw New Exception("No answer for """ & forms.Last().Text & """ (" & forms.Last().GetType().Name & ")")
            End If
        Catch ex As Exception
            failure = ex
            ' Cancel followed by Close ends the modal dialog, which lets the blocked module call
            ' continue.
            forms.Last().DialogResult = DialogResult.Cancel
            forms.Last().Close()
        End Try
    End Sub

    Protected Shared Function Ctl(Of T As Control)(ByVal form As Form, ByVal name As String) As T
        ' The search includes nested containers. An unknown name throws, and inside a step that
        ' exception becomes the script's failure.
        Return CType(form.Controls.Find(name, True)(0), T)
    End Function

    ''' <summary>
    ''' Clicks after the timer's turn ends, so a dialog the click opens is answered by the next turn.
    ''' </summary>
    Protected Shared Sub Click(ByVal form As Form, ByVal buttonName As String)
        form.BeginInvoke(New MethodInvoker(Sub() Ctl(Of Button)(form, buttonName).PerformClick()))
    End Sub

    ''' <summary>
    ''' The step counts as answered as soon as its action runs on the void screen, whether or not
    ''' the action opens anything.
    ''' </summary>
    Protected Shared Function OnScreen(ByVal action As Action(Of Form)) As Func(Of Form, Boolean)
        Return Function(form As Form)
                   If form.GetType().Name <> SCREEN Then
                       Return False
                   End If
                   action(form)
                   Return True
               End Function
    End Function

    ''' <summary>
    ''' The receipt numbers in the screen's bill list, joined with commas.
    ''' </summary>
    Protected Shared Function ListedReceipts(ByVal form As Form) As String
        Return String.Join(",", Ctl(Of ListView)(form, "lvwBillNumber").Items.Cast(Of ListViewItem).Select(Function(item) item.SubItems(1).Text))
    End Function

    ''' <summary>
    ''' Selects the bill at index in the screen's list and presses the select button.
    ''' </summary>
    Protected Shared Function SelectBill(ByVal index As Integer) As Func(Of Form, Boolean)
        Return OnScreen(Sub(form)
                            For Each item As ListViewItem In Ctl(Of ListView)(form, "lvwBillNumber").Items
                                ' Every other item is deselected, so only the item at index is
                                ' selected when the button is clicked.
                                item.Selected = (item.Index = index)
                            Next
                            Click(form, "cmdSelectBill")
                        End Sub)
    End Function

    Protected Shared Function Press(ByVal buttonName As String) As Func(Of Form, Boolean)
        Return OnScreen(Sub(form) Click(form, buttonName))
    End Function

    ''' <summary>
    ''' Answers a message box, after checking its caption.
    ''' </summary>
    Protected Shared Function Reply(ByVal caption As String, ByVal result As DialogResult) As Func(Of Form, Boolean)
        Return Function(form As Form)
                   ' A message box is recognised by the form's type name. A caption mismatch
                   ' throws, which fails the script and closes the box.
                   If form.GetType().Name <> "MessageBoxForm" Then
                       Return False
                   End If
                   AssertEqual(caption, form.Text, "Message caption")
                   form.DialogResult = result
                   Return True
               End Function
    End Function

    ''' <summary>
    ''' Fills the staff authorization dialog; reasonIndex ticks one reason. A blank code cancels it.
    ''' </summary>
    Protected Shared Function Authorize(ByVal staffCode As String, Optional ByVal password As String = "1234", Optional ByVal note As String = "", _
                                        Optional ByVal reasonIndex As Integer = -1) As Func(Of Form, Boolean)
        Return Function(form As Form)
                   If form.GetType().Name <> "frmAuthorizeStaff" Then
                       Return False
                   End If
                   If staffCode = "" Then
                       Click(form, "cmdCancel")
                       Return True
                   End If
                   ' The fields are filled before the click is queued, so OK sees them. The
                   ' default password matches staff 7's seeded hash.
                   Ctl(Of TextBox)(form, "txtStaffCode").Text = staffCode
                   Ctl(Of TextBox)(form, "txtPassword").Text = password
                   Ctl(Of TextBox)(form, "txtNote").Text = note
                   If reasonIndex >= 0 Then
                       Ctl(Of CheckedListBox)(form, "lstReason").SetItemChecked(reasonIndex, True)
                   End If
                   Click(form, "cmdOK")
                   Return True
               End Function
    End Function
#End Region

End Class
