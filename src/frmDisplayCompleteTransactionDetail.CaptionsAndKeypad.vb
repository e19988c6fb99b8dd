' Sets the captions on the completed-transaction search form and runs its on-screen numeric
' keypad. Each caption comes from POSLanguageFunction.GetLanguageText with first argument 23 and
' its own index, and some are chosen by shop settings, the interface type or the _displayFor mode.
' Entering the date or bill-number controls switches the search option to match. The digit, back
' and clear buttons act on txtTarget, which is assigned outside this file; the digit, back and
' clear buttons do nothing while it is Nothing. Ok hides the pad and fires cmdSearchBill's click,
' so searching runs through the same handler as the on-form button.
Imports POSMySQL.POSControl
Imports pRoMiSeUtil.pRoMiSeUtil
Imports FrontUtil
Imports FrontUtil.clsUtilData

Partial Friend Class frmDisplayCompleteTransactionDetail
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The modes the form can be opened in; SetTextInControl uses the current _displayFor value to
    ''' pick the header and window title.
    ''' </summary>
    Enum DisplayCompleteTransactionFor
        ForVoid
        ForReprint
        ForCloneTransaction
        ForChangeProduct
    End Enum

    ''' <summary>
    ''' Only assigns Text properties and reads settings, so it can run again to refresh captions.
    ''' Every lookup uses group 23; the index picks the caption and the string after it is passed as
    ''' the third argument.
    ''' </summary>
    Private Sub SetTextInControl()
        lblReceiptType.Text = POSLanguageFunction.GetLanguageText(23, 1, "ค้นหา")
        lblReceiptTypeNormal.Text = POSLanguageFunction.GetLanguageText(23, 2, "ใบเสร็จรับเงิน")

        grbSearchCompleteTransactionDetail.Text = POSLanguageFunction.GetLanguageText(23, 3, "ค้นหาใบเสร็จที่ต้องการ")
        optSearchBillByDate.Text = POSLanguageFunction.GetLanguageText(23, 4, "ค้นหาจากวันที่ขาย")
        ' Values 1 to 4 of PrintReferenceBarCodeInReceipt give the bill-number option the
        ' reference-number caption, index 73. Any other value defers to
        ' POSCreateReferenceNoForTransaction: 1 also gives index 73, anything else gives index 5.
        ' For example, property 0 with the flag at 1 still shows index 73.
        Select Case POSShopProperty("PrintReferenceBarCodeInReceipt")
            Case 1, 2, 3, 4
                optSearchBillByBillNumber.Text = POSLanguageFunction.GetLanguageText(23, 73, "ค้นหาจากเลขอ้างอิง")
            Case Else
                If POSCreateReferenceNoForTransaction = 1 Then
                    optSearchBillByBillNumber.Text = POSLanguageFunction.GetLanguageText(23, 73, "ค้นหาจากเลขอ้างอิง")
                Else
                    optSearchBillByBillNumber.Text = POSLanguageFunction.GetLanguageText(23, 5, "ค้นหาจากเลขที่บิล")
                End If
        End Select
        lblToDate.Text = POSLanguageFunction.GetLanguageText(23, 6, "ถึง")
        ' The separator is a fixed slash, not looked up by language.
        lblBillNumberSeparator.Text = "/"

        grbDisplayTransactionDetail.Text = POSLanguageFunction.GetLanguageText(23, 7, "รายละเอียดของใบเสร็จที่เลือก")
        lblReceiptNumber.Text = POSLanguageFunction.GetLanguageText(23, 8, "เลขที่ใบเสร็จ :")
        lblPaidTime.Text = POSLanguageFunction.GetLanguageText(23, 9, "วัน-เวลา :")
        ' The restaurant interface labels the name field and column as table names, indexes 10 and
        ' 11; every other interface type uses customer-name captions, indexes 12 and 13.
        Select Case POSCurrentInterface
            Case POSTypeClass.ShopType.ForRestaurant
                lblCustomerName.Text = POSLanguageFunction.GetLanguageText(23, 10, "ชื่อโต๊ะ :")
                chdTableName.Text = POSLanguageFunction.GetLanguageText(23, 11, "โต๊ะ")
            Case Else
                lblCustomerName.Text = POSLanguageFunction.GetLanguageText(23, 12, "ชื่อลูกค้า :")
                chdTableName.Text = POSLanguageFunction.GetLanguageText(23, 13, "ชื่อลูกค้า")
        End Select

        chdVoidBillNumber.Text = POSLanguageFunction.GetLanguageText(23, 14, "เลขที่ใบเสร็จ")
        chdPaidTime.Text = POSLanguageFunction.GetLanguageText(23, 15, "เวลาที่จ่าย")
        ' The leading and trailing spaces in these default strings are passed through unchanged,
        ' so the column captions keep that padding.
        chdVoidProductName.Text = POSLanguageFunction.GetLanguageText(23, 16, "             รายการ")
        chdVoidAmount.Text = POSLanguageFunction.GetLanguageText(23, 17, "จำนวน   ")
        chdVoidPricePerUnit.Text = POSLanguageFunction.GetLanguageText(23, 18, "ราคา/หน่วย   ")
        chdTotalPrice.Text = POSLanguageFunction.GetLanguageText(23, 19, "ราคารวม    ")
        chdCMDetail.Text = POSLanguageFunction.GetLanguageText(23, 20, "             รายการ")
        chdCMAmount.Text = POSLanguageFunction.GetLanguageText(23, 21, "จำนวนเงิน   ")
        cmdSearchBill.Text = POSLanguageFunction.GetLanguageText(23, 22, "แสดงรายการที่ค้นหา")
        cmdSelectBill.Text = POSLanguageFunction.GetLanguageText(23, 23, "เลือกใบเสร็จ")
        xcmdReprintBill.Text = POSLanguageFunction.GetLanguageText(23, 24, "พิมพ์ใบเสร็จ")
        xcmdSubmitVoidBill.Text = POSLanguageFunction.GetLanguageText(23, 25, "Void ใบเสร็จ")
        xcmdCloneTransaction.Text = POSLanguageFunction.GetLanguageText(23, 26, "สร้างใบเสร็จใหม่")

        xcmdChangeProduct.Text = POSLanguageFunction.GetLanguageText(23, 69, "เปลี่ยนสินค้า")

        cmdClose.Text = POSLanguageFunction.GetLanguageText(23, 27, "Close")
        chkPrintInSmallReceipt.Text = POSLanguageFunction.GetLanguageText(23, 28, "พิมพ์ใบเสร็จอย่างย่อ")
        chkPrintVoidReceipt.Text = POSLanguageFunction.GetLanguageText(23, 29, "พิมพ์ใบเสร็จที่ยกเลิก")
        chkAlreadyPrintCloneOrder.Text = POSLanguageFunction.GetLanguageText(23, 66, "พิมพ์รายการที่สร้าง")
        chkIncludeVoidTransaction.Text = POSLanguageFunction.GetLanguageText(23, 68, "แสดงใบเสร็จที่ยกเลิก")
        lblBillTotalPrice.Text = POSLanguageFunction.GetLanguageText(23, 30, "ราคารวมทั้งหมด")

        ' Keypad captions are fixed literals and stay the same whatever the language text.
        xcmdHide.Text = "H"
        xcmdKeypadClear.Text = "C"
        xcmdKeypadBack.Text = "<<"
        xcmdZero.Text = "0"
        xcmdOne.Text = "1"
        xcmdTwo.Text = "2"
        xcmdThree.Text = "3"
        xcmdFour.Text = "4"
        xcmdFive.Text = "5"
        xcmdSix.Text = "6"
        xcmdSeven.Text = "7"
        xcmdEight.Text = "8"
        xcmdNine.Text = "9"
        xcmdKeypadOk.Text = "Ok"

        ' Each mode sets both the header label and the window title from its own index pair: 31/32
        ' for reprint, 33/34 for void, 35/36 for clone and 70/71 for change product. A value
        ' outside the enum matches no case, so both keep their designer text.
        Select Case _displayFor
            Case DisplayCompleteTransactionFor.ForReprint
                lblHeader.Text = POSLanguageFunction.GetLanguageText(23, 31, "เลือกใบเสร็จเพื่อทำการพิมพ์ใบเสร็จซ้ำ")
                Me.Text = POSLanguageFunction.GetLanguageText(23, 32, "เลือกใบเสร็จเพื่อทำการพิมพ์ใบเสร็จซ้ำ")
            Case DisplayCompleteTransactionFor.ForVoid
                lblHeader.Text = POSLanguageFunction.GetLanguageText(23, 33, "เลือกใบเสร็จเพื่อทำการยกเลิกใบเสร็จ")
                Me.Text = POSLanguageFunction.GetLanguageText(23, 34, "เลือกใบเสร็จเพื่อทำการยกเลิกใบเสร็จ")
            Case DisplayCompleteTransactionFor.ForCloneTransaction
                lblHeader.Text = POSLanguageFunction.GetLanguageText(23, 35, "เลือกใบเสร็จเพื่อทำการสร้างใบเสร็จใหม่")
                Me.Text = POSLanguageFunction.GetLanguageText(23, 36, "เลือกใบเสร็จเพื่อทำการสร้างใบเสร็จใหม่")

            Case DisplayCompleteTransactionFor.ForChangeProduct
                lblHeader.Text = POSLanguageFunction.GetLanguageText(23, 70, "เลือกใบเสร็จเพื่อทำการทำการเปลี่ยนสินค้า")
                Me.Text = POSLanguageFunction.GetLanguageText(23, 71, "เลือกใบเสร็จเพื่อทำการเปลี่ยนสินค้า")

        End Select
    End Sub


    ''' <summary>
    ''' Despite its name, this handler is wired only to dtpBillEndDate.Enter; focusing the end-date
    ''' picker selects search by date.
    ''' </summary>
    Private Sub dtpBillDate_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpBillEndDate.Enter
        optSearchBillByDate.Checked = True
    End Sub

    ''' <summary>
    ''' Focusing either part of the bill number selects search by bill number, so the user need not
    ''' click the option first.
    ''' </summary>
    Private Sub cboBillFrontPart_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboBillFrontPart.Enter
        optSearchBillByBillNumber.Checked = True
    End Sub

    Private Sub txtBillRearPart_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBillRearPart.Enter
        optSearchBillByBillNumber.Checked = True
    End Sub

    ''' <summary>
    ''' Aligns the pad's top with the search button and its right edge with cmdKeyBoard's right
    ''' edge. For example, with cmdKeyBoard.Left 500, Width 60 and a pad width of 240, the pad's
    ''' Left is 320 and its right edge is 560. BringToFront keeps it drawn above overlapping
    ''' controls.
    ''' </summary>
    Private Sub cmdKeyBoard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKeyBoard.Click
        grbNumberKeyPad.Top = cmdSearchBill.Top
        grbNumberKeyPad.Left = (cmdKeyBoard.Left - grbNumberKeyPad.Width) + cmdKeyBoard.Width
        grbNumberKeyPad.BringToFront()
        grbNumberKeyPad.Visible = True
    End Sub

    ''' <summary>
    ''' Each digit handler passes txtTarget and its one-character digit to
    ''' InsertKeyPadTextIntoTextBox; the handlers differ only in that digit.
    ''' </summary>
    Private Sub xcmdOne_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdOne.Click
        If Not (txtTarget Is Nothing) Then
            InsertKeyPadTextIntoTextBox(txtTarget, "1")
        End If
    End Sub

    Private Sub xcmdTwo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdTwo.Click
        If Not (txtTarget Is Nothing) Then
            InsertKeyPadTextIntoTextBox(txtTarget, "2")
        End If
    End Sub

    Private Sub xcmdThree_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdThree.Click
        If Not (txtTarget Is Nothing) Then
            InsertKeyPadTextIntoTextBox(txtTarget, "3")
        End If
    End Sub

    Private Sub xcmdFour_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdFour.Click
        If Not (txtTarget Is Nothing) Then
            InsertKeyPadTextIntoTextBox(txtTarget, "4")
        End If
    End Sub

    Private Sub xcmdFive_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdFive.Click
        If Not (txtTarget Is Nothing) Then
            InsertKeyPadTextIntoTextBox(txtTarget, "5")
        End If
    End Sub

    Private Sub xcmdSix_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdSix.Click
        If Not (txtTarget Is Nothing) Then
            InsertKeyPadTextIntoTextBox(txtTarget, "6")
        End If
    End Sub

    Private Sub xcmdSeven_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdSeven.Click
        If Not (txtTarget Is Nothing) Then
            InsertKeyPadTextIntoTextBox(txtTarget, "7")
        End If
    End Sub

    Private Sub xcmdEight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdEight.Click
        If Not (txtTarget Is Nothing) Then
            InsertKeyPadTextIntoTextBox(txtTarget, "8")
        End If
    End Sub

    Private Sub xcmdNine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdNine.Click
        If Not (txtTarget Is Nothing) Then
            InsertKeyPadTextIntoTextBox(txtTarget, "9")
        End If
    End Sub

    Private Sub xcmdZero_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdZero.Click
        If Not (txtTarget Is Nothing) Then
            InsertKeyPadTextIntoTextBox(txtTarget, "0")
        End If
    End Sub

    ''' <summary>
    ''' Searching only starts when the target has text; with empty text the pad stays open and
    ''' nothing is searched.
    ''' </summary>
    Private Sub xcmdKeypadOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles xcmdKeypadOk.Click
        If txtTarget.Text <> "" Then
            grbNumberKeyPad.Visible = False
            cmdSearchBill.PerformClick()
        End If
    End Sub

    Private Sub xcmdKeypadBack_Click(ByVal sender As Object, ByVal e As EventArgs) Handles xcmdKeypadBack.Click
        If Not (txtTarget Is Nothing) Then
            If txtTarget.Text <> "" Then
                ' Mid from position 1 for Len minus 1 characters drops the last character, so
                ' "1234" becomes "123". The caret is then set to the end so further digits follow
                ' the remaining text.
                txtTarget.Text = Mid(txtTarget.Text, 1, Len(txtTarget.Text) - 1)
                txtTarget.SelectionStart = Len(txtTarget.Text)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clears the target whatever it holds and leaves the pad open.
    ''' </summary>
    Private Sub xcmdKeypadClear_Click(ByVal sender As Object, ByVal e As EventArgs) Handles xcmdKeypadClear.Click
        If Not (txtTarget Is Nothing) Then
            txtTarget.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Only hides the pad; text already typed into the target stays as it is.
    ''' </summary>
    Private Sub xcmdHide_Click(ByVal sender As Object, ByVal e As EventArgs) Handles xcmdHide.Click
        grbNumberKeyPad.Visible = False
    End Sub

End Class
