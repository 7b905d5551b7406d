' Stand-in for the register vendor's SDK, which is not to be had: the message, request tag,
' port settings and result code types that the driver calls. The register itself is
' CashRegister.vb, reached through TransportClient.vb.

''' <summary>One request or response message. Every field is text.</summary>
Public Structure MessageData
    Public Amount As String
    Public BatchItemsCount As String
    Public BatchItemsDetail As String
    Public BillSerialNo As String
    Public CashierId As String
    Public CashierPwd As String
    Public Commision As String
    Public DepartmentId As String
    Public DepartmentInfo As String
    Public DepLimitAmount As String
    Public DispatchNote As String
    Public DocumentType As String
    Public EcrMode As String
    Public EndDate As String
    Public EndRNo As String
    Public EndTime As String
    Public EndZNo As String
    Public IsLaterOn As String
    Public IsTakeComm As String
    Public ItemName As String
    Public MerchantNo As String
    Public OrderNo As String
    Public OwnerName As String
    Public PaymentType As String
    Public ProcessType As String
    Public Rate As String
    Public ReceiptNum As String
    Public RemainAmount As String
    Public ReportType As String
    Public StartDate As String
    Public StartRNo As String
    Public StartTime As String
    Public StartZNo As String
    Public Title As String
    Public TranId As String
    Public VatGroup As String
    Public VatRates As String
    Public Vkn As String
    Public ZNum As String
End Structure

Public NotInheritable Class RequestTags
    Public Const msgREQ_Ping As Integer = 1
    Public Const msgREQ_HeartBeat As Integer = 2
    Public Const msgREQ_GMP3Echo As Integer = 3
    Public Const msgREQ_GMP3Pair As Integer = 4
    Public Const msgREQ_CashierLogin As Integer = 5
    Public Const msgREQ_CashierLogout As Integer = 6
    Public Const msgREQ_OpenDocument As Integer = 7
    Public Const msgREQ_BatchTran As Integer = 8
    Public Const msgREQ_DoTran As Integer = 9
    Public Const msgREQ_DoPayment As Integer = 10
    Public Const msgREQ_CloseDocument As Integer = 11
    Public Const msgREQ_ChangeEcrMode As Integer = 12
    Public Const msgREQ_PrintReport As Integer = 13
    Public Const msgREQ_ReceiptInq As Integer = 14
    Public Const msgREQ_GetVatRates As Integer = 15
    Public Const msgREQ_GetDepList As Integer = 16
    Public Const msgREQ_SetDepList As Integer = 17
    Public Const msgREQ_GetBankList As Integer = 18
    Public Const msgREQ_GetMealAppList As Integer = 19
End Class

Public Structure PortSettings
    Public strSerialPort As String
    Public strServerAddr As String
    Public iServerPort As Integer
End Structure

Public Enum ConnectionKind
    RS232
    TCPIP
End Enum

''' <summary>The register's result codes: 0 is success, and 1 is never used.</summary>
Public Enum RegisterError
    None = 0
    BadPortSettings = 2
    NotConnected = 3
    UnknownRequest = 4
    CashierRequired = 5
    NotLoggedIn = 6
    DocumentAlreadyOpen = 7
    NoOpenDocument = 8
    BadBatchRecord = 9
    BadProcessType = 10
    NoSuchLine = 11
    DiscountTooLarge = 12
    BadAmount = 13
    PaymentRemaining = 14
    UnknownReport = 15
    BadReportRange = 16
    ReceiptNotFound = 17
    BadDepartment = 18
End Enum
