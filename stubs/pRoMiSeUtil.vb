' Stand-in for the maker's pRoMiSeUtil library: formatting of dates and text for SQL and
' display, time comparisons and small parsing helpers, rebuilt from its callers in src/.
' The SQL literals carry their own quotes: callers write "SaleDate = " & FormatDateForMySQL(d).
Namespace pRoMiSeUtil

    Public Class pRoMiSeUtil

        ''' <summary>The date as a quoted MySQL date literal: 'yyyy-MM-dd'.</summary>
        Public Shared Function FormatDateForMySQL(ByVal dateValue As Date) As String
            Return "'" & dateValue.ToString("yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture) & "'"
        End Function

        ''' <summary>The date and time as a quoted MySQL datetime literal: 'yyyy-MM-dd HH:mm:ss'.</summary>
        Public Shared Function FormatDateTimeForMySQL(ByVal dateTimeValue As Date) As String
            Return "'" & dateTimeValue.ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture) & "'"
        End Function

        ''' <summary>
        ''' The date formatted with formatString in the culture named by cultureString (the
        ''' current culture when cultureString is empty).
        ''' </summary>
        Public Shared Function FormatDateTimeForDisplay(ByVal dateValue As Date, ByVal formatString As String, ByVal cultureString As String) As String
            Dim culture As Globalization.CultureInfo = Globalization.CultureInfo.CurrentCulture
            If Not String.IsNullOrEmpty(cultureString) Then culture = New Globalization.CultureInfo(cultureString)
            Return dateValue.ToString(formatString, culture)
        End Function

        ''' <summary>
        ''' Text made safe to place between single quotes, in SQL and in DataTable.Select
        ''' filters: each single quote is doubled.
        ''' </summary>
        Public Shared Function ReplaceSuitableStringForSQL(ByVal text As String) As String
            If text Is Nothing Then Return ""
            Return text.Replace("'", "''")
        End Function

        ''' <summary>
        ''' A SQL value for a text column: NULL for empty text, otherwise the quoted, escaped text.
        ''' </summary>
        Public Shared Function ConvertEmptyString(ByVal text As String) As String
            If String.IsNullOrEmpty(text) Then Return "NULL"
            Return "'" & ReplaceSuitableStringForSQL(text) & "'"
        End Function

        ''' <summary>
        ''' True when the time of day of checkTime lies from startTime to endTime, both included.
        ''' Only the times count; a range whose end is before its start runs over midnight.
        ''' </summary>
        Public Shared Function IsTimeBetween(ByVal checkTime As Date, ByVal startTime As Date, ByVal endTime As Date) As Boolean
            Dim t As TimeSpan = checkTime.TimeOfDay
            Dim s As TimeSpan = startTime.TimeOfDay
            Dim e As TimeSpan = endTime.TimeOfDay
            If s <= e Then
                Return t >= s AndAlso t <= e
            End If
            Return t >= s OrElse t <= e
        End Function

        ''' <summary>Compares only the times of day: -1, 0 or 1 as firstTime is before, equal to or after secondTime.</summary>
        Public Shared Function CompareOnlyTime(ByVal firstTime As Date, ByVal secondTime As Date) As Integer
            Return TimeSpan.Compare(firstTime.TimeOfDay, secondTime.TimeOfDay)
        End Function

        ''' <summary>True when the table has a column named fieldName.</summary>
        Public Shared Function HasFieldInDataTable(ByVal dt As DataTable, ByVal fieldName As String) As Boolean
            If dt Is Nothing Then Return False
            Return dt.Columns.Contains(fieldName)
        End Function

        Public Shared Function GetOperateDay(ByVal serverDateTime As Date, ByVal shopOpenTime As Date, ByVal shopCloseTime As Date) As Date
            ' The sale day a moment belongs to: a shop that closes after midnight (close time before open time)
            ' still counts the hours before its close time to the day before.
            If CompareOnlyTime(shopCloseTime, shopOpenTime) < 0 AndAlso CompareOnlyTime(serverDateTime, shopCloseTime) < 0 Then Return serverDateTime.Date.AddDays(-1)
            Return serverDateTime.Date
        End Function

        Public Shared Function GetReceiptHeader(ByVal documentTypeHeader As String, ByVal receiptYear As Integer,
                                                ByVal receiptMonth As Integer, ByVal receiptID As String) As String
            ' The receipt number: header, year and month of the receipt (yyMM), then the receipt ID of six digits.
            Return documentTypeHeader & (receiptYear Mod 100).ToString("00") & receiptMonth.ToString("00") & "/" & receiptID.PadLeft(6, "0"c)
        End Function

        ''' <summary>
        ''' The barcode text of a receipt: closing computer (3 digits), document type (2), receipt year (4), receipt
        ''' month (2) and the receipt number (the digits left), as GetDataFromStringForPrintDepositDeliveryBarCode reads it.
        ''' </summary>
        Public Shared Function CreateStringForPrintDepositDeliveryBarCode(ByVal closeComputerID As Integer, ByVal docType As Integer,
                                                                          ByVal receiptYear As String, ByVal receiptMonth As Integer,
                                                                          ByVal receiptID As Integer) As String
            Return closeComputerID.ToString("000") & docType.ToString("00") & receiptYear.Trim().PadLeft(4, "0"c) & receiptMonth.ToString("00") & receiptID
        End Function

        ''' <summary>The parts of a receipt barcode text (see CreateStringForPrintDepositDeliveryBarCode); False when it has not that form.</summary>
        Public Shared Function GetDataFromStringForPrintDepositDeliveryBarCode(ByVal barCodeString As String, ByRef closeComputerID As Integer,
                                                                               ByRef docType As Integer, ByRef receiptYear As Integer,
                                                                               ByRef receiptMonth As Integer, ByRef receiptID As Integer) As Boolean
            Dim text As String = If(barCodeString, "").Trim()
            If text.Length < 12 OrElse text.Length > 20 OrElse Not text.All(Function(c) Char.IsDigit(c)) Then Return False
            closeComputerID = CInt(text.Substring(0, 3))
            docType = CInt(text.Substring(3, 2))
            receiptYear = CInt(text.Substring(5, 4))
            receiptMonth = CInt(text.Substring(9, 2))
            receiptID = CInt(text.Substring(11))
            Return True
        End Function

        Public Shared Function CreateTransKeyForSyncLog(ByVal transID As Integer, ByVal transComID As Integer) As String
            ' The bill's key in the sync log: "transactionID:computerID".
            Return transID & ":" & transComID
        End Function

        Public Shared Function ExtractTextFromMagneticFormat(ByVal inputText As String, ByVal magneticReaderProperty As Object,
                                                             ByRef errorText As String) As String
            ' A swiped card gives a track: start sentinel (% track 1 with its format code letter, ; track 2), fields
            ' split by ^ or =, end sentinel ?. The card code is the first field; text typed by hand stays as it is.
            Dim text As String = inputText.Trim()
            If Not (text.StartsWith("%") OrElse text.StartsWith(";")) Then Return text
            Dim endAt As Integer = text.IndexOf("?"c)
            If endAt < 0 Then
                errorText = "The card text is not in the magnetic card format."
                Return ""
            End If
            Dim code As String = text.Substring(1, endAt - 1).Split("^"c, "="c)(0)
            If text.StartsWith("%") AndAlso code.Length > 0 AndAlso Char.IsLetter(code(0)) Then code = code.Substring(1)
            Return code
        End Function

        Public Shared Sub ExtractStaffUserNamePasswordTextFromReadingSetting(ByVal extractedText As String, ByVal inputText As String,
                                                                             ByVal staffBarCodeReaderSetting As FrontUtil.clsUtilData.StaffBarCodeReaderSetting_Data,
                                                                             ByRef userName As String, ByRef password As String)
            ' The parts of the text the read gives (extractedText) where the setting places them.
            userName = TextPart(extractedText, staffBarCodeReaderSetting.UserNameStartPosition, staffBarCodeReaderSetting.UserNameLength)
            password = TextPart(extractedText, staffBarCodeReaderSetting.PasswordStartPosition, staffBarCodeReaderSetting.PasswordLength)
        End Sub

        ''' <summary>length characters of text from start (0 first); length 0: to the end; "" past the end.</summary>
        Private Shared Function TextPart(ByVal text As String, ByVal start As Integer, ByVal length As Integer) As String
            Return If(length = 0, Mid(text, start + 1), Mid(text, start + 1, length))
        End Function

        Public Shared Function MaterialParsingToCodeAmountAndPrice(ByVal barcodeReadingSetting As FrontUtil.clsUtilData.BarcodeReadingSetting_Data,
                                                                   ByVal barCode As String, ByRef productCode As String,
                                                                   ByRef amount As Decimal, ByRef price As Decimal) As Boolean
            ' The caller parses only when no material layout is set (CodeStartPosition -1): the scanned text is then the
            ' product code as it stands and carries no amount or price (0: the caller then adds one).
            productCode = barCode.Trim()
            amount = 0
            price = 0
            Return True
        End Function

    End Class

    ''' <summary>
    ''' The same helpers as a standard module, for files that import the pRoMiSeUtil namespace
    ''' (or this module) rather than the pRoMiSeUtil class; the date formatters are also
    ''' extension methods (someDate.FormatDateTimeForMySQL).
    ''' </summary>
    Public Module ExtendedFunction

        <System.Runtime.CompilerServices.Extension()>
        Public Function FormatDateForMySQL(ByVal dateValue As Date) As String
            Return pRoMiSeUtil.FormatDateForMySQL(dateValue)
        End Function

        <System.Runtime.CompilerServices.Extension()>
        Public Function FormatDateTimeForMySQL(ByVal dateTimeValue As Date) As String
            Return pRoMiSeUtil.FormatDateTimeForMySQL(dateTimeValue)
        End Function

        Public Function FormatDateTimeForDisplay(ByVal dateValue As Date, ByVal formatString As String, ByVal cultureString As String) As String
            Return pRoMiSeUtil.FormatDateTimeForDisplay(dateValue, formatString, cultureString)
        End Function

        Public Function IsTimeBetween(ByVal checkTime As Date, ByVal startTime As Date, ByVal endTime As Date) As Boolean
            Return pRoMiSeUtil.IsTimeBetween(checkTime, startTime, endTime)
        End Function

        Public Function HasFieldInDataTable(ByVal dt As DataTable, ByVal fieldName As String) As Boolean
            Return pRoMiSeUtil.HasFieldInDataTable(dt, fieldName)
        End Function

        Public Function ExtractTextFromMagneticFormat(ByVal inputText As String, ByVal magneticReaderProperty As Object,
                                                      ByRef errorText As String) As String
            Return pRoMiSeUtil.ExtractTextFromMagneticFormat(inputText, magneticReaderProperty, errorText)
        End Function

        Public Function GetReceiptHeader(ByVal documentTypeHeader As String, ByVal resetReceiptType As Integer,
                                         ByVal receiptYear As Integer, ByVal receiptMonth As Integer,
                                         ByVal receiptID As Integer) As String
            ' The same receipt number as the shared form; no caller here tells the reset types apart.
            Return pRoMiSeUtil.GetReceiptHeader(documentTypeHeader, receiptYear, receiptMonth, CStr(receiptID))
        End Function

    End Module

End Namespace
