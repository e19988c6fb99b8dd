Imports System.Globalization
Imports System.IO

Namespace pRoMiSeUtil

    ''' <summary>
    ''' Formatting, rounding and small helpers shared by the front program's screens and SQL.
    ''' </summary>
    Public Module pRoMiSeUtil

        Public Function FormatDateTimeForDisplay(ByVal dateValue As Object, ByVal formatString As String, ByVal cultureName As String) As String
            Return CDate(dateValue).ToString(formatString, New CultureInfo(cultureName))
        End Function

        ''' <summary>
        ''' The receipt number as printed: header, two-digit month, four-digit year, "/" and the
        ''' number, e.g. "AB032017/125". The screen's reference search reads it back in that form,
        ''' so the reset type does not change it.
        ''' </summary>
        Public Function GetReceiptHeader(ByVal receiptHeader As String, ByVal resetReceiptType As Integer, ByVal receiptYear As Object, _
                                         ByVal receiptMonth As Object, ByVal receiptID As Object) As String
            Return receiptHeader & CInt(receiptMonth).ToString("00") & CInt(receiptYear).ToString("0000") & "/" & CStr(receiptID)
        End Function

        ''' <summary>
        ''' Rounds to noDigit decimals in steps of roundTo units of the last digit. roundType 1 rounds
        ''' to the nearest step, 2 up and 3 down; any other type leaves the price as it is.
        ''' </summary>
        Public Function RoundingPrice(ByVal price As Decimal, ByVal roundType As Integer, ByVal roundTo As POSTypeClass.RoundTo, ByVal noDigit As Integer) As Decimal
            Dim stepSize As Decimal = Math.Max(1, CInt(roundTo)) / CDec(10 ^ noDigit)
            Select Case roundType
                Case 1
                    Return Math.Round(price / stepSize, MidpointRounding.AwayFromZero) * stepSize
                Case 2
                    Return Math.Ceiling(price / stepSize) * stepSize
                Case 3
                    Return Math.Floor(price / stepSize) * stepSize
                Case Else
                    Return price
            End Select
        End Function

        ''' <summary>
        ''' Puts each row's sale-mode prefix in front of its product name, e.g. "(T) Coffee".
        ''' </summary>
        Public Sub SetProductNameBySaleMode(ByVal dt As DataTable, ByVal productNameField As String, ByVal prefixField As String)
            For Each row As DataRow In dt.Rows
                If Not IsDBNull(row(prefixField)) AndAlso CStr(row(prefixField)) <> "" Then
                    row(productNameField) = row(prefixField) & " " & row(productNameField)
                End If
            Next
        End Sub

        ''' <summary>
        ''' A quoted MySQL datetime literal, ready to be placed in SQL text.
        ''' </summary>
        Public Function FormatDateTimeForMySQL(ByVal dateValue As Date) As String
            Return "'" & dateValue.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture) & "'"
        End Function

        Public Function FormatDateForMySQL(ByVal dateValue As Date) As String
            Return "'" & dateValue.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture) & "'"
        End Function

        ''' <summary>
        ''' Escapes a value for use inside a single-quoted SQL string.
        ''' </summary>
        Public Function ReplaceSuitableStringForSQL(ByVal value As Object) As String
            If value Is Nothing OrElse IsDBNull(value) Then
                Return ""
            End If
            Return CStr(value).Replace("\", "\\").Replace("'", "''")
        End Function

        Public Function HasFieldInDataTable(ByVal dt As DataTable, ByVal fieldName As String) As Boolean
            Return dt.Columns.Contains(fieldName)
        End Function

        ''' <summary>
        ''' Appends a time-stamped line to the program's log file in its own folder; logFileName
        ''' names another file there when it is not blank.
        ''' </summary>
        Public Sub WriteDataToLogFile(ByVal logText As String, ByVal logFileName As String)
            If Trim(logFileName) = "" Then
                logFileName = "POSFrontLog.txt"
            End If
            File.AppendAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, logFileName), _
                               Now.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture) & " " & logText & Environment.NewLine)
        End Sub

        ''' <summary>
        ''' The price in the currency's own number of decimals (column DecimalDigit of currencyRow).
        ''' </summary>
        Public Function Currency_DisplayCurrencyPriceString(ByVal currencyPrice As Decimal, ByVal dtCurrency As DataTable, ByVal currencyRow As DataRow) As String
            Return FormatNumber(currencyPrice, CInt(currencyRow("DecimalDigit")))
        End Function

        ''' <summary>
        ''' Types the key's text at the caret, replacing any selected text.
        ''' </summary>
        Public Sub InsertKeyPadTextIntoTextBox(ByVal targetTextBox As TextBox, ByVal keyText As String)
            targetTextBox.SelectedText = keyText
        End Sub

    End Module

End Namespace
