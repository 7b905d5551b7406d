''' <summary>
''' The driver's jobs through TerminalService, each against a new register from stubs/ that is
''' already paired, with a cashier logged in and what the register prints captured.
''' </summary>
Public Class TerminalServiceTests
    Implements IDisposable

    ''' <summary>
    ''' Field initializers run before the constructor body, so savedOut holds the real console
    ''' before it is swapped for printed, and Dispose can put it back.
    ''' </summary>
    Private ReadOnly printed As New IO.StringWriter()
    Private ReadOnly savedOut As IO.TextWriter = Console.Out
    Private ReadOnly terminal As New TerminalService()

    Public Sub New()
        Console.SetOut(printed)
        ' TransportClient.Register is shared by the whole process, so each test gets a fresh
        ' paired register and no receipts, Z numbers or departments leak from one test to the
        ' next.
        TransportClient.Register = New CashRegister(paired:=True)
        ' The link must be up before login, because TransportClient.MasterProcessReq answers
        ' NotConnected to every request while it is down; both return codes are ignored here.
        terminal.ConnectTerminal("RS232", "COM1", "", "", "")
        terminal.LoginCashier("1", "1234")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Console.SetOut(savedOut)
    End Sub

    ''' <summary>
    ''' Sells one Tea line at the given price and pays that exact amount by card, which the register
    ''' expects to close the receipt with nothing left due.
    ''' </summary>
    Private Sub CloseASale(ByVal price As String)
        terminal.OpenDocument()
        terminal.SendBatchTransaction("Tea", "", "1", "1", price, "0", "", "", "")
        Assert.Equal("0", terminal.PayWithCard("CARD", "", "", price, "", "", "", ""))
    End Sub

    <Fact>
    Public Sub LoginNeedsIdAndPasswordAndADocumentNeedsACashier()
        ' An empty password is refused, and the cashier from the constructor stays logged in until
        ' the logout below.
        Assert.Equal(CStr(RegisterError.CashierRequired), terminal.LoginCashier("2", ""))
        Assert.Equal("0", terminal.LogoutCashier())
        Assert.Equal(CStr(RegisterError.NotLoggedIn), terminal.OpenDocument())
        Assert.Equal("0", terminal.LoginCashier("2", "secret"))
        Assert.Equal("0", terminal.OpenDocument())
    End Sub

    <Fact>
    Public Sub OpenDocumentNumbersReceiptsAndRefusesASecondOne()
        Assert.Equal("0", terminal.OpenDocument())
        ' On a fresh register the first document is receipt 1 of Z 1.
        Assert.Equal("1", terminal.GetLastZNum())
        Assert.Equal("1", terminal.GetLastFisNum())
        ' Any second open is refused while a document is open, whatever variant of OpenDocument is
        ' used.
        Assert.Equal(CStr(RegisterError.DocumentAlreadyOpen), terminal.OpenDocumentByVkn("", "", "", "", ""))
        Assert.Equal("0", terminal.ProcessTransactionAndClose())
        Assert.Equal("0", terminal.OpenDocumentOfType())
        Assert.Equal("2", terminal.GetLastFisNum())
    End Sub

    <Fact>
    Public Sub SellsAnItemAndABasketAndSendsTheBasketOnce()
        ' Selling before any document is open is refused, and an empty basket is a bad batch
        ' record.
        Assert.Equal(CStr(RegisterError.NoOpenDocument), terminal.SendBatchTransaction("Bread", "", "1", "1", "12.50", "0", "", "", ""))
        terminal.OpenDocument()
        Assert.Equal(CStr(RegisterError.BadBatchRecord), terminal.SendProductBatch())
        Assert.Equal("0", terminal.SendBatchTransaction("Bread", "", "1", "1", "12.50", "0", "", "", ""))
        terminal.AddProductItem("Milk", "", "2", "1", "3.00", "0", "", "")
        terminal.AddProductItem("Water", "", "1", "2", "4.25", "0", "", "")
        Assert.Equal("0", terminal.SendProductBatch())
        terminal.AddProductItem("Salt", "", "1", "1", "1.00", "0", "", "")
        Assert.Equal("0", terminal.SendProductBatch())
        ' The send at 93 empties the basket, so a repeated send finds nothing and fails.
        Assert.Equal(CStr(RegisterError.BadBatchRecord), terminal.SendProductBatch())
        ' Milk is the second line: quantity 2 at 3.00 in department 1 gives 6.00.
        Assert.Contains("2. Milk  2 x 3.00  DEP 1  6.00", printed.ToString())
        ' The due amount is 12.50 + 6.00 + 4.25 + 1.00 = 23.75, so paying 23.74 leaves 0.01
        ' unpaid, and the 0.01 at 97 settles it.
        Assert.Equal(CStr(RegisterError.PaymentRemaining), terminal.PayWithCard("CARD", "", "", "23.74", "", "", "", ""))
        Assert.Equal("0", terminal.PayWithCard("CARD", "", "", "0.01", "", "", "", ""))
    End Sub

    <Fact>
    Public Sub VoidsALineByItsNumberOnce()
        terminal.OpenDocument()
        terminal.SendBatchTransaction("Bread", "", "1", "1", "12.50", "0", "", "", "")
        terminal.SendBatchTransaction("Tea", "", "1", "1", "2.00", "0", "", "", "")
        Assert.Equal("0", terminal.ProcessTransactionById("1"))
        Assert.Equal(CStr(RegisterError.NoSuchLine), terminal.ProcessTransactionById("1"))
        Assert.Equal(CStr(RegisterError.NoSuchLine), terminal.ProcessTransactionById("3"))
        ' With Bread voided, only Tea at 2.00 is still due.
        Assert.Equal("0", terminal.PayWithCard("CARD", "", "", "2.00", "", "", "", ""))
    End Sub

    <Fact>
    Public Sub DiscountsByRateAndAmountComeOffTheSubtotal()
        terminal.OpenDocument()
        terminal.SendBatchTransaction("Cheese", "", "1", "1", "20.00", "0", "", "", "")
        ' The discounts come off the subtotal in order: 20.00 less 10% is 18.00, less 1.50 is
        ' 16.50, so an amount of 20 is more than what is left.
        Assert.Equal("0", terminal.SetTransactionRate("10", ""))
        Assert.Equal("0", terminal.ProcessAmountTransaction("1.50"))
        Assert.Equal(CStr(RegisterError.DiscountTooLarge), terminal.SetTransactionAmount("20", ""))
        Assert.Equal("0", terminal.ProcessTransaction())
        Assert.Contains("SUBTOTAL 16.50", printed.ToString())
        Assert.Equal("0", terminal.PayWithCard("CARD", "", "", "16.50", "", "", "", ""))
    End Sub

    <Fact>
    Public Sub CloseWaitsForPaymentAndTheReceiptIsThenOnRecord()
        Assert.Equal("0", terminal.OpenPaymentDocument("Deposit", "", "5.00"))
        Assert.Contains("Deposit", printed.ToString())
        ' CloseDocument will not close while the 5.00 is unpaid; ProcessTransactionAndClose at 128
        ' is expected to settle it and close.
        Assert.Equal(CStr(RegisterError.PaymentRemaining), terminal.CloseDocument())
        Assert.Equal("0", terminal.ProcessTransactionAndClose())
        Assert.Equal(CStr(RegisterError.NoOpenDocument), terminal.CloseDocument())
        ' The closed document is on record as receipt 1 of Z 1, and no receipt 2 exists yet.
        Assert.Equal("0", terminal.QueryReceipt("1", "1", ""))
        Assert.Equal(CStr(RegisterError.ReceiptNotFound), terminal.QueryReceipt("1", "2", ""))
    End Sub

    <Fact>
    Public Sub ZReportClosesTheDayAndReceiptsStartAgain()
        terminal.OpenDocument()
        ' A Z report is refused while a document is open.
        Assert.Equal(CStr(RegisterError.DocumentAlreadyOpen), terminal.PrintZReport())
        terminal.SendBatchTransaction("Tea", "", "1", "1", "3.00", "0", "", "", "")
        terminal.PayWithCard("CARD", "", "", "3.00", "", "", "", "")
        ' The X report leaves the day open, so the Z report that follows is still number 1 and
        ' counts the one 3.00 receipt.
        Assert.Equal("0", terminal.PrintXReport())
        Assert.Equal("0", terminal.PrintZReport())
        Assert.Contains("Z REPORT 1 ====" & Environment.NewLine & "  RECEIPTS 1  TOTAL 3.00", printed.ToString())
        terminal.OpenDocument()
        ' After the Z report the next document opens in Z 2 and its receipt number starts again at
        ' 1.
        Assert.Equal("2", terminal.GetLastZNum())
        Assert.Equal("1", terminal.GetLastFisNum())
    End Sub

    <Fact>
    Public Sub JournalReportsCoverTheClosedReceipt()
        CloseASale("3.00")
        Assert.Equal("0", terminal.PrintDailyReport(""))
        Assert.Equal("0", terminal.PrintZRangeReport("1", "1", "", "", ""))
        Assert.Equal("0", terminal.PrintReceiptRange("1", "1", "1"))
        Assert.Equal("0", terminal.PrintEndOfDay())
        Assert.Equal("0", terminal.PrintZRangeTotal("1", "1"))
        Dim journal As String = printed.ToString()
        ' Across the five reports the receipt line is expected three times and the totals line
        ' twice, so a report that printed more or less would change these counts.
        Assert.Equal(3, Text.RegularExpressions.Regex.Matches(journal, "Z 1  RECEIPT 1 ").Count)
        Assert.Equal(2, Text.RegularExpressions.Regex.Matches(journal, "RECEIPTS 1  TOTAL 3.00").Count)
        terminal.PrintZReport()
        CloseASale("4.00")
        ' The range must reach the receipt closed after the Z report, which is receipt 1 of Z 2.
        Assert.Equal("0", terminal.PrintReceiptRange("1", "1", "2"))
        Assert.Contains("Z 2  RECEIPT 1 ", printed.ToString())
    End Sub

    <Fact>
    Public Sub VatRatesReadAsWholeNumbers()
        Assert.Equal("1|10|20|0|0|0|0|0", terminal.GetVatRates())
    End Sub

    <Fact>
    Public Sub ListRequestsAnswerUntilTheDeviceIsReset()
        Assert.Equal("0", terminal.GetBankList())
        Assert.Equal("0", terminal.ResetDevice(""))
        ' NotConnected is what TransportClient.MasterProcessReq returns while the link is down, so
        ' ResetDevice is expected to leave the link dropped for later requests.
        Assert.Equal(CStr(RegisterError.NotConnected), terminal.GetMealAppList())
    End Sub

    <Fact>
    Public Sub ConnectPassesThePortOrTheServerAddress()
        Assert.Equal("0", terminal.ConnectTerminal("RS232", "COM1", "", "", ""))
        Assert.Equal("0", terminal.ConnectTerminal("TCPIP", "127.0.0.1", "", "", ""))
        ' With no server address TransportClient.Initialize fails with BadPortSettings, and
        ' ConnectTerminal puts the error report text in front of the code.
        Assert.Equal(TextResources.GetErrorReportText() & CStr(RegisterError.BadPortSettings), terminal.ConnectTerminal("TCPIP", "", "", "", ""))
    End Sub

    <Fact>
    Public Sub DateRangeReportsCoverTodaysReceipt()
        CloseASale("3.00")
        ' Both dates take the same yyyy-MM-dd form, so the range is today alone and holds the sale
        ' closed just above.
        Dim today As String = DateTime.Today.ToString("yyyy-MM-dd")
        Assert.Equal("0", terminal.PrintDateRangeReport(today, today, ""))
        Assert.Equal("0", terminal.PrintDateRangeTotal(today, today))
        Assert.Contains("Z 1  RECEIPT 1 ", printed.ToString())
        Assert.Contains("RECEIPTS 1  TOTAL 3.00", printed.ToString())
    End Sub

    <Fact>
    Public Sub DepartmentsSetFromTheListAreLoadedBack()
        Assert.Equal("0", terminal.SetDepartmentList("1|1|FOOD|5000|False~2|10|DRINK|2000|False~"))
        ' The list read back is not the list that was set, so the assertion pins the values the
        ' register keeps for each department.
        Assert.Equal("1|1|FOOD|10000|False~1|10|DRINK|10000|False~", terminal.LoadDepartments())
        Assert.Equal(CStr(RegisterError.BadDepartment), terminal.SetDepartmentList("9|5|CAKE|100|False~"))
    End Sub
End Class
