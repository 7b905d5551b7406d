''' <summary>
''' The driver's public base: the operations a point-of-sale front end calls on a fiscal register.
''' </summary>
Public MustInherit Class TerminalBaseClass
    ''' <summary>
    ''' Every operation takes its inputs as strings and returns a String, which the example only
    ''' prints. QueryDefault and QueryDefault2 to QueryDefault10 are overload families that differ
    ''' only in how many strings they take, from none to ten. String and [String] name the same
    ''' type, so a new overload needs a count its family does not use yet.
    ''' </summary>
    Public MustOverride Function QueryDefault(ByVal value1 As String, ByVal value2 As String) As String
    ''' <summary>
    ''' Being MustOverride, each overload, this parameterless one included, has to be implemented by
    ''' every concrete subclass, even one that has no use for it.
    ''' </summary>
    Public MustOverride Function QueryDefault() As String
    Public MustOverride Function QueryDefault6() As String
    ''' <summary>
    ''' The example calls this after LoginCashier and before its sale, discount and payment calls.
    ''' </summary>
    Public MustOverride Function OpenDocument() As String
    ''' <summary>
    ''' This, OpenDocumentByVkn and OpenVknDocument declare the same five parameters in the same
    ''' order, so only the method chosen tells an implementation which of the three was meant.
    ''' </summary>
    Public MustOverride Function OpenDocumentWithOrder(ByVal WareHouseProcessPermition As [String], ByVal WareHouseApplNr As [String], ByVal Vkn As [String], ByVal TCNo As [String], ByVal BelgeNo As [String]) As String
    Public MustOverride Function OpenDocumentOfType() As String
    Public MustOverride Function OpenDocumentByVkn(ByVal WareHouseProcessPermition As [String], ByVal WareHouseApplNr As [String], ByVal Vkn As [String], ByVal TCNo As [String], ByVal BelgeNo As [String]) As String
    Public MustOverride Function OpenVknDocument(ByVal WareHouseProcessPermition As [String], ByVal WareHouseApplNr As [String], ByVal Vkn As [String], ByVal TCNo As [String], ByVal BelgeNo As [String]) As String
    Public MustOverride Function OpenPaymentDocument(ByVal ItemTitle As [String], ByVal VknNo As [String], ByVal Isk_Amount As [String]) As String
    Public MustOverride Function OpenMerchantDocument(ByVal MerchentNo As String, ByVal BelgeNo As String, ByVal Extra As String, ByVal Amount As String, ByVal OwnerName As String, ByVal Commision As String) As String
    Public MustOverride Function ResetDevice(ByVal value As String) As String
    ''' <summary>
    ''' The example passes RS232 or TCPIP as type and puts the serial port name or the server
    ''' address in port, leaving baud, serverip and serverport empty, so those three may arrive
    ''' empty.
    ''' </summary>
    Public MustOverride Function ConnectTerminal(ByVal type As [String], ByVal port As [String], ByVal baud As [String], ByVal serverip As [String], ByVal serverport As [String]) As String
    ''' <summary>
    ''' The example reads both this and GetLastFisNum after every call, whatever that call returned,
    ''' and prints them next to its result.
    ''' </summary>
    Public MustOverride Function GetLastZNum() As String
    Public MustOverride Function GetLastFisNum() As String
    Public MustOverride Function QueryReceipt(ByVal ref_no As String, ByVal tran_id As String, ByVal app_log As String) As String
    ''' <summary>
    ''' The example calls this for its subtotal step, after the discount and before PayWithCard.
    ''' </summary>
    Public MustOverride Function ProcessTransaction() As String
    Public MustOverride Function ProcessTransactionAndClose() As String
    Public MustOverride Function CloseDocument() As String
    ''' <summary>
    ''' In the example ProductText is Bread, Barkod is empty, Miktar and DepartmanId are both 1,
    ''' Fiyat is 12.50 with a decimal point and Isk_Amount is 0.
    ''' </summary>
    Public MustOverride Function SendBatchTransaction(ByVal ProductText As [String], ByVal Barkod As [String], ByVal Miktar As [String], ByVal DepartmanId As [String], ByVal Fiyat As [String], ByVal Isk_Amount As [String], ByVal PriceUnit As [String], ByVal Extra1 As [String], ByVal Extra2 As [String]) As String
    ''' <summary>
    ''' Takes no items itself. In the example two AddProductItem calls come first, and
    ''' AddProductItem is not declared on this base class, so code holding only a TerminalBaseClass
    ''' reference cannot make them.
    ''' </summary>
    Public MustOverride Function SendProductBatch() As String
    ''' <summary>
    ''' Has the same first seven parameters as SendBatchTransaction, in the same order, without
    ''' Extra1 and Extra2.
    ''' </summary>
    Public MustOverride Function SendBatchPayment(ByVal ProductText As [String], ByVal Barkod As [String], ByVal Miktar As [String], ByVal DepartmanId As [String], ByVal Fiyat As [String], ByVal Isk_Amount As [String], ByVal PriceUnit As [String]) As String
    ''' <summary>
    ''' The example logs in with CashierId 1 and Password 1234, after ConnectTerminal and before
    ''' OpenDocument.
    ''' </summary>
    Public MustOverride Function LoginCashier(ByVal CashierId As String, ByVal Password As String) As String
    Public MustOverride Function LogoutCashier() As String
    Public MustOverride Function ProcessTransactionById(ByVal TranId As [String]) As String
    ''' <summary>
    ''' SetTransactionRate and SetTransactionAmount each carry an Extra string, while
    ''' SetRateTransaction and ProcessAmountTransaction take the value alone. The example calls
    ''' SetTransactionAmount with 1.00 and an empty Extra.
    ''' </summary>
    Public MustOverride Function SetTransactionRate(ByVal Rate As [String], ByVal Extra As [String]) As String
    Public MustOverride Function SetTransactionAmount(ByVal Amount As [String], ByVal Extra As [String]) As String
    Public MustOverride Function ProcessAmountTransaction(ByVal Amount As [String]) As String
    Public MustOverride Function SetRateTransaction(ByVal Rate As [String]) As String
    ''' <summary>
    ''' The example prints the X report before the Z report, both after PayWithCard.
    ''' </summary>
    Public MustOverride Function PrintZReport() As String
    Public MustOverride Function PrintXReport() As String
    Public MustOverride Function PrintDailyReport(ByVal Value As [String]) As String
    Public MustOverride Function PrintDateRangeReport(ByVal Start_Date As String, ByVal End_Date As String, ByVal Start_Time As String) As String
    Public MustOverride Function PrintZRangeReport(ByVal StartZNum As [String], ByVal EndZNum As [String], ByVal ProcessType_Z_RAPORU As [String], ByVal ProcessType_SORGULAMA As [String], ByVal Start_Time As [String]) As String
    Public MustOverride Function PrintReceiptRange(ByVal StartRecNum As [String], ByVal StartZNum As [String], ByVal EndZNum As [String]) As String
    Public MustOverride Function PrintDateRangeTotal(ByVal StartDate As [String], ByVal EndDate As [String]) As String
    Public MustOverride Function PrintZRangeTotal(ByVal StartZNum As [String], ByVal EndZNum As [String]) As String
    Public MustOverride Function PrintEndOfDay() As String
    ''' <summary>
    ''' Besides PaymentType and Amount, the other six are positional strings named only by number.
    ''' The example passes CARD and 21.75 and leaves the other six empty.
    ''' </summary>
    Public MustOverride Function PayWithCard(ByVal PaymentType As [String], ByVal Param2 As [String], ByVal Param3 As [String], ByVal Amount As [String], ByVal Param5 As [String], ByVal Param6 As [String], ByVal Param7 As [String], ByVal Param8 As [String]) As String
    Public MustOverride Function GetBankList() As String
    Public MustOverride Function GetMealAppList() As String
    Public MustOverride Function GetVatRates() As String
    Public MustOverride Function LoadDepartments() As String
    Public MustOverride Function SetDepartmentList(ByVal v As [String]) As String
    Public MustOverride Function QueryDefault(ByVal value1 As [String], ByVal value2 As [String], ByVal value3 As [String], ByVal value4 As [String]) As String
    Public MustOverride Function QueryDefault2(ByVal value1 As [String], ByVal value2 As [String]) As String
    Public MustOverride Function QueryDefault2() As String
    Public MustOverride Function QueryDefault2(ByVal value1 As [String]) As String
    Public MustOverride Function QueryDefault3(ByVal value1 As [String]) As String
    Public MustOverride Function QueryDefault(ByVal value1 As [String], ByVal value2 As [String], ByVal value3 As [String], ByVal value4 As [String], ByVal value5 As [String]) As String
    Public MustOverride Function QueryDefault(ByVal value1 As [String], ByVal value2 As [String], ByVal value3 As [String], ByVal value4 As [String], ByVal value5 As [String], ByVal value6 As [String], ByVal value7 As [String]) As String
    Public MustOverride Function QueryDefault2(ByVal value1 As [String], ByVal value2 As [String], ByVal value3 As [String], ByVal value4 As [String], ByVal value5 As [String]) As String
    Public MustOverride Function QueryDefault(ByVal value1 As [String], ByVal value2 As [String], ByVal value3 As [String], ByVal value4 As [String], ByVal value5 As [String], ByVal value6 As [String]) As String
    Public MustOverride Function QueryDefault3(ByVal value1 As [String], ByVal value2 As [String], ByVal value3 As [String], ByVal value4 As [String], ByVal value5 As [String]) As String
    Public MustOverride Function QueryDefault4(ByVal value1 As [String], ByVal value2 As [String], ByVal value3 As [String], ByVal value4 As [String], ByVal value5 As [String]) As String
    Public MustOverride Function QueryDefault5(ByVal value1 As [String], ByVal value2 As [String], ByVal value3 As [String], ByVal value4 As [String], ByVal value5 As [String]) As String
    Public MustOverride Function QueryDefault6(ByVal value1 As [String], ByVal value2 As [String], ByVal value3 As [String], ByVal value4 As [String], ByVal value5 As [String]) As String
    Public MustOverride Function QueryDefault7(ByVal value1 As [String], ByVal value2 As [String], ByVal value3 As [String], ByVal value4 As [String], ByVal value5 As [String]) As String
    Public MustOverride Function QueryDefault8(ByVal value1 As [String], ByVal value2 As [String], ByVal value3 As [String], ByVal value4 As [String], ByVal value5 As [String]) As String
    Public MustOverride Function QueryDefault9(ByVal value1 As [String], ByVal value2 As [String], ByVal value3 As [String], ByVal value4 As [String], ByVal value5 As [String]) As String
    Public MustOverride Function QueryDefault10(ByVal value1 As [String], ByVal value2 As [String], ByVal value3 As [String], ByVal value4 As [String], ByVal value5 As [String]) As String
    Public MustOverride Function QueryDefault4(ByVal value1 As [String]) As String
    Public MustOverride Function QueryDefault(ByVal value1 As [String]) As String
    Public MustOverride Function QueryDefault4() As String
    Public MustOverride Function QueryDefault5(ByVal value1 As [String]) As String
    Public MustOverride Function QueryDefault5() As String
    Public MustOverride Function QueryDefault(ByVal value1 As [String], ByVal value2 As [String], ByVal value3 As [String], ByVal value4 As [String], ByVal value5 As [String], ByVal value6 As [String], ByVal value7 As [String], ByVal value8 As [String], ByVal value9 As [String], ByVal value10 As [String]) As String
    Public MustOverride Function QueryDefault(ByVal value1 As [String], ByVal value2 As [String], ByVal value3 As [String]) As String
    Public MustOverride Function QueryDefault7() As String
    Public MustOverride Function QueryDefault3() As String
End Class
