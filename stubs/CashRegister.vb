' Stand-in for the fiscal cash register, which is not to be had. It keeps its memory in this
' process and writes to the console what a register prints. Amounts are in hundredths,
' quantities in thousandths.

Public Class CashRegister
    Private Class SaleLine
        Public Name As String = ""
        Public Department As Integer
        Public Quantity As Long
        Public Price As Long
        Public Voided As Boolean

        Public Function Amount() As Long
            Return CLng(Math.Round(Price * Quantity / 1000.0))
        End Function
    End Class

    Private Class Document
        Public Type As String
        Public ReceiptNo As Integer
        Public BaseAmount As Long
        Public Discounts As Long
        Public ReadOnly Lines As New List(Of SaleLine)
        Public ReadOnly Payments As New List(Of KeyValuePair(Of String, Long))

        Public Function Total() As Long
            Return BaseAmount + Lines.Where(Function(l) Not l.Voided).Sum(Function(l) l.Amount()) - Discounts
        End Function
        Public Function Remaining() As Long
            Return Math.Max(0, Total() - Payments.Sum(Function(p) p.Value))
        End Function
    End Class

    Private Class JournalEntry
        Public ZNo As Integer
        Public ReceiptNo As Integer
        Public Time As DateTime
        Public Total As Long
        Public Payments As List(Of KeyValuePair(Of String, Long))
    End Class

    Private Class Department
        Public Id As String
        Public Name As String
        Public Limit As String
        Public VatGroup As Integer
    End Class

    Private paired As Boolean
    Private cashier As String
    Private zNo As Integer = 1
    Private receiptNo As Integer
    Private mode As String
    Private doc As Document
    Private ReadOnly journal As New List(Of JournalEntry)
    Private ReadOnly vatRates As Integer() = {1, 10, 20, 0, 0, 0, 0, 0}
    Private ReadOnly departments As New List(Of Department)

    Public Sub New(Optional ByVal paired As Boolean = False)
        Me.paired = paired
    End Sub

    ''' <summary>Handles one request and returns 0 or a RegisterError.</summary>
    Public Function Handle(ByVal tag As Integer, ByVal req As MessageData, ByRef rsp As MessageData) As Integer
        Select Case tag
            Case RequestTags.msgREQ_GMP3Echo
                Return If(paired, 1, 0)
            Case RequestTags.msgREQ_GMP3Pair
                paired = True
                Return 1
            Case RequestTags.msgREQ_Ping, RequestTags.msgREQ_HeartBeat, RequestTags.msgREQ_GetBankList, RequestTags.msgREQ_GetMealAppList
            Case RequestTags.msgREQ_CashierLogin
                If String.IsNullOrEmpty(req.CashierId) OrElse String.IsNullOrEmpty(req.CashierPwd) Then Return RegisterError.CashierRequired
                cashier = req.CashierId
                Console.WriteLine("CASHIER " & cashier)
            Case RequestTags.msgREQ_CashierLogout
                cashier = Nothing
            Case RequestTags.msgREQ_OpenDocument, RequestTags.msgREQ_BatchTran, RequestTags.msgREQ_DoTran
                Dim result As Integer
                If tag = RequestTags.msgREQ_OpenDocument Then
                    result = OpenDocument(req)
                ElseIf doc Is Nothing Then
                    result = RegisterError.NoOpenDocument
                ElseIf tag = RequestTags.msgREQ_BatchTran Then
                    result = AddBatch(req.BatchItemsDetail)
                Else
                    result = DoTran(req)
                End If
                rsp.ZNum = zNo.ToString()
                rsp.ReceiptNum = receiptNo.ToString()
                Return result
            Case RequestTags.msgREQ_DoPayment
                If doc Is Nothing Then Return RegisterError.NoOpenDocument
                Dim amount As Long
                If Not TryWhole(req.Amount, amount) OrElse amount <= 0 Then Return RegisterError.BadAmount
                doc.Payments.Add(New KeyValuePair(Of String, Long)(req.PaymentType, amount))
                Console.WriteLine("  PAYMENT " & req.PaymentType & " " & Money(amount))
                rsp.RemainAmount = doc.Remaining().ToString()
            Case RequestTags.msgREQ_CloseDocument
                If doc Is Nothing Then Return RegisterError.NoOpenDocument
                If doc.Remaining() > 0 Then Return RegisterError.PaymentRemaining
                journal.Add(New JournalEntry With {.ZNo = zNo, .ReceiptNo = doc.ReceiptNo, .Time = DateTime.Now, .Total = doc.Total(), .Payments = doc.Payments})
                Console.WriteLine("  TOTAL " & Money(doc.Total()))
                Console.WriteLine("==== END OF RECEIPT " & doc.ReceiptNo & " ====")
                doc = Nothing
            Case RequestTags.msgREQ_ChangeEcrMode
                mode = req.EcrMode
            Case RequestTags.msgREQ_PrintReport
                Return PrintReport(req)
            Case RequestTags.msgREQ_ReceiptInq
                Dim z, r As Integer
                If Not Integer.TryParse(req.ZNum, z) OrElse Not Integer.TryParse(req.ReceiptNum, r) OrElse
                   Not journal.Any(Function(e) e.ZNo = z AndAlso e.ReceiptNo = r) Then Return RegisterError.ReceiptNotFound
            Case RequestTags.msgREQ_GetVatRates
                rsp.VatRates = String.Concat(vatRates.Select(Function(v) v.ToString("D4")))
            Case RequestTags.msgREQ_GetDepList
                rsp.DepartmentInfo = String.Concat(departments.Select(Function(d) d.Id & "," & d.Name & "," & d.Limit & "," & vatRates(d.VatGroup - 1).ToString("D4") & "#"))
            Case RequestTags.msgREQ_SetDepList
                Dim group As Integer
                Dim name As String = FromHex(req.ItemName)
                If Not Integer.TryParse(req.VatGroup, group) OrElse group < 1 OrElse group > 8 OrElse String.IsNullOrEmpty(name) Then Return RegisterError.BadDepartment
                departments.RemoveAll(Function(d) d.Id = req.DepartmentId)
                departments.Add(New Department With {.Id = req.DepartmentId, .Name = name, .Limit = req.DepLimitAmount, .VatGroup = group})
            Case Else
                Return RegisterError.UnknownRequest
        End Select
        Return RegisterError.None
    End Function

    Private Function OpenDocument(ByVal req As MessageData) As Integer
        If cashier Is Nothing Then Return RegisterError.NotLoggedIn
        If doc IsNot Nothing Then Return RegisterError.DocumentAlreadyOpen
        Dim amount As Long
        If Not String.IsNullOrEmpty(req.Amount) AndAlso Not TryWhole(req.Amount, amount) Then Return RegisterError.BadAmount
        receiptNo += 1
        doc = New Document With {.Type = req.DocumentType, .ReceiptNo = receiptNo, .BaseAmount = amount}
        Console.WriteLine("==== RECEIPT " & receiptNo & "  Z " & zNo & "  " & DateTime.Now.ToString("yyyy-MM-dd HH:mm") & "  CASHIER " & cashier & " ====")
        If Not String.IsNullOrEmpty(req.Title) Then Console.WriteLine("  " & FromHex(req.Title))
        If amount <> 0 Then Console.WriteLine("  AMOUNT " & Money(amount))
        Return RegisterError.None
    End Function

    ''' <summary>Adds the sale line of each [...] record; nothing is added when one can't be read.</summary>
    Private Function AddBatch(ByVal detail As String) As Integer
        Dim added As New List(Of SaleLine)
        Dim start As Integer = If(detail, "").IndexOf("["c)
        While start >= 0
            Dim finish As Integer = detail.IndexOf("]"c, start)
            If finish < 0 Then Return RegisterError.BadBatchRecord
            Dim line As New SaleLine
            Dim hasQuantity, hasPrice As Boolean
            For Each field As String In detail.Substring(start + 1, finish - start - 1).Split(";"c)
                Dim value As String = If(field.Length > 3, field.Substring(3), "")
                Select Case Left(field, 3)
                    Case "QT="
                        hasQuantity = TryWhole(value, line.Quantity)
                        If Not hasQuantity Then Return RegisterError.BadBatchRecord
                    Case "PR="
                        hasPrice = TryWhole(value, line.Price)
                        If Not hasPrice Then Return RegisterError.BadBatchRecord
                    Case "DP="
                        If Not Integer.TryParse(value, line.Department) Then Return RegisterError.BadBatchRecord
                    Case "TX="
                        line.Name = FromHex(value)
                        If line.Name Is Nothing Then Return RegisterError.BadBatchRecord
                End Select
            Next
            If Not (hasQuantity AndAlso hasPrice) Then Return RegisterError.BadBatchRecord
            added.Add(line)
            start = detail.IndexOf("["c, finish)
        End While
        If added.Count = 0 Then Return RegisterError.BadBatchRecord
        For Each line As SaleLine In added
            doc.Lines.Add(line)
            Console.WriteLine("  " & doc.Lines.Count & ". " & line.Name & "  " & (line.Quantity / 1000.0).ToString("0.###", Globalization.CultureInfo.InvariantCulture) &
                              " x " & Money(line.Price) & "  DEP " & line.Department & "  " & Money(line.Amount()))
        Next
        Return RegisterError.None
    End Function

    Private Function DoTran(ByVal req As MessageData) As Integer
        Select Case req.ProcessType
            Case "1"
                Console.WriteLine("  SUBTOTAL " & Money(doc.Total()))
            Case "2"
                Dim rest As Long = doc.Remaining()
                If rest > 0 Then doc.Payments.Add(New KeyValuePair(Of String, Long)("CASH", rest))
                Console.WriteLine("  CASH " & Money(rest))
            Case "3"
                Dim n As Integer
                If Not Integer.TryParse(req.TranId, n) OrElse n < 1 OrElse n > doc.Lines.Count OrElse doc.Lines(n - 1).Voided Then Return RegisterError.NoSuchLine
                doc.Lines(n - 1).Voided = True
                Console.WriteLine("  VOID " & n & ". " & doc.Lines(n - 1).Name & "  -" & Money(doc.Lines(n - 1).Amount()))
            Case "4", "5"
                Dim value, discount As Long
                If Not TryWhole(If(req.ProcessType = "4", req.Rate, req.Amount), value) OrElse value < 0 Then Return RegisterError.BadAmount
                discount = If(req.ProcessType = "4", CLng(Math.Round(doc.Total() * value / 10000.0)), value)
                If discount > doc.Total() Then Return RegisterError.DiscountTooLarge
                doc.Discounts += discount
                Console.WriteLine("  DISCOUNT" & If(req.ProcessType = "4", " " & Money(value) & "%", "") & "  -" & Money(discount))
            Case Else
                Return RegisterError.BadProcessType
        End Select
        Return RegisterError.None
    End Function

    Private Function PrintReport(ByVal req As MessageData) As Integer
        Dim today As IEnumerable(Of JournalEntry) = journal.Where(Function(e) e.ZNo = zNo)
        Select Case req.ReportType
            Case "1048576"
                If doc IsNot Nothing Then Return RegisterError.DocumentAlreadyOpen
                PrintTotals("Z REPORT " & zNo, today)
                zNo += 1
                receiptNo = 0
            Case "2097152"
                PrintTotals("X REPORT", today)
            Case "5242880"
                PrintCopy("DAY'S DOCUMENTS", today)
            Case "3211264"
                PrintTotals("END OF DAY", today)
            Case "3342337", "4194561"
                Dim first, last As DateTime
                Dim culture = Globalization.CultureInfo.InvariantCulture
                If Not DateTime.TryParseExact(req.StartDate, "yyyyMMdd", culture, Globalization.DateTimeStyles.None, first) OrElse
                   Not DateTime.TryParseExact(req.EndDate, "yyyyMMdd", culture, Globalization.DateTimeStyles.None, last) Then Return RegisterError.BadReportRange
                Dim chosen = journal.Where(Function(e) e.Time.Date >= first AndAlso e.Time.Date <= last)
                Dim title As String = req.StartDate & ".." & req.EndDate
                If req.ReportType = "3342337" Then PrintCopy("JOURNAL COPY " & title, chosen) Else PrintTotals("TOTALS " & title, chosen)
            Case "3342338", "4194565"
                Dim z1, z2, r1, r2 As Integer
                If Not Integer.TryParse(req.StartZNo, z1) OrElse Not Integer.TryParse(req.EndZNo, z2) Then Return RegisterError.BadReportRange
                Dim chosen = journal.Where(Function(e) e.ZNo >= z1 AndAlso e.ZNo <= z2)
                If Not String.IsNullOrEmpty(req.StartRNo) Then
                    If Not Integer.TryParse(req.StartRNo, r1) OrElse Not Integer.TryParse(req.EndRNo, r2) Then Return RegisterError.BadReportRange
                    chosen = chosen.Where(Function(e) e.ReceiptNo >= r1 AndAlso e.ReceiptNo <= r2)
                End If
                Dim title As String = "Z " & z1 & ".." & z2
                If req.ReportType = "3342338" Then PrintCopy("JOURNAL COPY " & title, chosen) Else PrintTotals("TOTALS " & title, chosen)
            Case Else
                Return RegisterError.UnknownReport
        End Select
        Return RegisterError.None
    End Function

    Private Sub PrintTotals(ByVal title As String, ByVal entries As IEnumerable(Of JournalEntry))
        Console.WriteLine("==== " & title & " ====")
        Console.WriteLine("  RECEIPTS " & entries.Count() & "  TOTAL " & Money(entries.Sum(Function(e) e.Total)))
        For Each byType In entries.SelectMany(Function(e) e.Payments).GroupBy(Function(p) p.Key)
            Console.WriteLine("  " & byType.Key & " " & Money(byType.Sum(Function(p) p.Value)))
        Next
    End Sub

    Private Sub PrintCopy(ByVal title As String, ByVal entries As IEnumerable(Of JournalEntry))
        Console.WriteLine("==== " & title & " ====")
        For Each e As JournalEntry In entries
            Console.WriteLine("  Z " & e.ZNo & "  RECEIPT " & e.ReceiptNo & "  " & e.Time.ToString("yyyy-MM-dd HH:mm") & "  TOTAL " & Money(e.Total))
        Next
    End Sub

    Private Shared Function Money(ByVal hundredths As Long) As String
        Return (hundredths / 100D).ToString("0.00", Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>Reads a whole number sent as text; the driver may send a rounding tail such as 234.99999999999997.</summary>
    Private Shared Function TryWhole(ByVal text As String, ByRef value As Long) As Boolean
        Dim d As Double
        If Not Double.TryParse(text, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, d) Then Return False
        value = CLng(Math.Round(d))
        Return True
    End Function

    ''' <summary>UTF-8 text sent as hex, two characters a byte; Nothing when it isn't hex.</summary>
    Private Shared Function FromHex(ByVal hex As String) As String
        hex = If(hex, "")
        If hex.Length Mod 2 <> 0 Then Return Nothing
        Dim bytes(hex.Length \ 2 - 1) As Byte
        For i As Integer = 0 To bytes.Length - 1
            If Not Byte.TryParse(hex.Substring(2 * i, 2), Globalization.NumberStyles.HexNumber, Nothing, bytes(i)) Then Return Nothing
        Next
        Return Text.Encoding.UTF8.GetString(bytes)
    End Function
End Class
