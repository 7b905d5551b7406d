Imports System.Threading
''' <summary>
''' Overrides return Integer result codes through a String return type, so the caller gets the code
''' as decimal text, except where a method returns TextResources text, parsed response data or the
''' Nothing from GetEmptyObject.
''' </summary>
Public Class TerminalService
    Inherits TerminalBaseClass

    ''' <summary>
    ''' A structure, so an envelope declared as Nothing starts with reqMem and rspMem unset; every
    ''' sender assigns both a New MessageData before calling MasterProcessReq.
    ''' </summary>
    Private Structure RequestEnvelope
        Public ReqTag As Integer
        Public reqMem As MessageData
        ''' <summary>
        ''' Handed to MasterProcessReq together with reqMem; callers read ZNum, ReceiptNum, VatRates
        ''' or DepartmentInfo from it after the call returns.
        ''' </summary>
        Public rspMem As MessageData
    End Structure

    ''' <summary>
    ''' One queued product for SendProductBatch; values stay as the caller's strings and are only
    ''' converted when the batch text is built, so a malformed Fiyat or Miktar surfaces at send time
    ''' rather than in AddProductItem.
    ''' </summary>
    Private Structure ProductLine
        ''' <summary>
        ''' Set to the item's index in urunlistesi at the moment it was added.
        ''' </summary>
        Public SatirNo As Integer
        Public Barkod As String
        Public UrunAdi As String
        Public Fiyat As String
        Public Miktar As String
        Public DepartmanId As String
    End Structure

    Dim g_nDocumentStatus As Integer = 1
    Dim g_nIsGetMealApp As Integer = 0
    Dim g_Thread As System.Threading.Thread = Nothing
    Dim lockObj As New Object()
    Dim g_tempThread As System.Threading.Thread = Nothing
    Dim lockTempObj As New Object()
    Dim g_nCmdProcessing As Integer = 0
    ''' <summary>
    ''' Shared envelope overwritten by ConnectTerminal, the batch, report, list, VAT and department
    ''' calls, each time with a new MessageData; the transaction calls that copy ItemName or TranId
    ''' from it see whatever the most recent of those calls left there. Until one of them runs, its
    ''' reqMem is unset.
    ''' </summary>
    Dim TranPrms As RequestEnvelope = Nothing
    ''' <summary>
    ''' Replaced each time ConnectTerminal starts a heartbeat thread; the thread body reads this
    ''' field to get the token it watches.
    ''' </summary>
    Dim g_cancelToken As CancellationTokenSource
    ''' <summary>
    ''' Queue of products filled by AddProductItem and read by SendProductBatch; grown one slot per
    ''' add with ReDim Preserve.
    ''' </summary>
    Dim urunlistesi() As ProductLine
    ''' <summary>
    ''' Count of queued products and also the index the next AddProductItem writes to;
    ''' SendProductBatch resets it to zero after a successful send.
    ''' </summary>
    Dim urunlistesisatir As Integer

    Public Sub New()
        ' A System.Timers.Timer with a 10000 ms interval; it repeats by default, and each Elapsed
        ' runs OnTimedEvent on a thread-pool thread, separate from the heartbeat thread
        ' ConnectTerminal starts.
        Dim timer_heartbeat = New System.Timers.Timer(10000)

        AddHandler timer_heartbeat.Elapsed, AddressOf OnTimedEvent
        timer_heartbeat.Start()

    End Sub
    ''' <summary>
    ''' Timer handler; the work is pushed onto a pool thread with Task.Run and does nothing while
    ''' TransportClient reports no connection.
    ''' </summary>
    Private Async Sub OnTimedEvent(ByVal source As String, ByVal e As System.EventArgs)
        Await Task.Run(Sub()
                           If TransportClient.IsConnected() Then
                               Dim pingParams As RequestEnvelope = Nothing
                               pingParams.ReqTag = RequestTags.msgREQ_Ping
                               pingParams.reqMem = New MessageData
                               pingParams.rspMem = New MessageData
                           End If
                       End Sub)
    End Sub

    ''' <summary>
    ''' Each QueryDefault-style override only returns GetEmptyObject, so its caller receives Nothing
    ''' rather than an empty string or a result code.
    ''' </summary>
    Public Overrides Function QueryDefault(ByVal value1 As String, ByVal value2 As String) As String
        Return GetEmptyObject()
    End Function
    Public Overrides Function QueryDefault() As String
        Return GetEmptyObject()
    End Function
    Public Overrides Function QueryDefault6() As String
        Return GetEmptyObject()
    End Function
    ''' <summary>
    ''' Opens a document with every option flag and ProcessType set to the default flag. The result
    ''' code is returned whether or not it signals success, and PosState is updated from the
    ''' response in either case; CInt throws on non-numeric text such as an empty string, so a
    ''' response lacking these fields makes the call throw after the request has already gone out.
    ''' </summary>
    Public Overrides Function OpenDocument() As String
        Dim ltranParams As RequestEnvelope = Nothing
        ltranParams.ReqTag = RequestTags.msgREQ_OpenDocument
        ltranParams.reqMem = New MessageData
        ltranParams.rspMem = New MessageData

        ltranParams.reqMem.IsLaterOn = TextResources.GetDefaultFlag()
        ltranParams.reqMem.DispatchNote = TextResources.GetDefaultFlag()
        ltranParams.reqMem.IsTakeComm = TextResources.GetDefaultFlag()

        ltranParams.reqMem.ProcessType = TextResources.GetDefaultFlag()

        Dim lresult As Integer = TransportClient.MasterProcessReq(ltranParams.ReqTag, ltranParams.reqMem, ltranParams.rspMem)
        PosState.zno = CInt(ltranParams.rspMem.ZNum)
        PosState.fisno = CInt(ltranParams.rspMem.ReceiptNum)
        Return lresult
    End Function
    ''' <summary>
    ''' Argument mapping differs from the names: the Vkn argument is padded and sent as OrderNo,
    ''' WareHouseApplNr becomes BillSerialNo and WareHouseProcessPermition is sent in the Vkn field,
    ''' with DocumentType set to the default flag.
    ''' </summary>
    Public Overrides Function OpenDocumentWithOrder(ByVal WareHouseProcessPermition As [String], ByVal WareHouseApplNr As [String], ByVal Vkn As [String], ByVal TCNo As [String], ByVal BelgeNo As [String]) As String
        Dim ltranParams As RequestEnvelope = Nothing
        ltranParams.ReqTag = RequestTags.msgREQ_OpenDocument
        ltranParams.reqMem = New MessageData
        ltranParams.rspMem = New MessageData

        ltranParams.reqMem.IsLaterOn = TextResources.GetDefaultFlag()
        ltranParams.reqMem.DispatchNote = TextResources.GetDefaultFlag()
        ltranParams.reqMem.IsTakeComm = TextResources.GetDefaultFlag()
        ltranParams.reqMem.DocumentType = TextResources.GetDefaultFlag()
        ' PadLeft only widens: "123" becomes "0000123", while a value of seven or more characters
        ' passes through unchanged.
        ltranParams.reqMem.OrderNo = Vkn.PadLeft(7, "0")
        ltranParams.reqMem.BillSerialNo = WareHouseApplNr
        ltranParams.reqMem.Vkn = WareHouseProcessPermition

        Dim lresult As Integer = TransportClient.MasterProcessReq(ltranParams.ReqTag, ltranParams.reqMem, ltranParams.rspMem)
        PosState.zno = CInt(ltranParams.rspMem.ZNum)
        PosState.fisno = CInt(ltranParams.rspMem.ReceiptNum)
        Return lresult
    End Function
    ''' <summary>
    ''' Same request as OpenDocument, except DocumentType comes from GetDocTypeClosing and
    ''' ProcessType is left unset.
    ''' </summary>
    Public Overrides Function OpenDocumentOfType() As String
        Dim ltranParams As RequestEnvelope = Nothing
        ltranParams.ReqTag = RequestTags.msgREQ_OpenDocument
        ltranParams.reqMem = New MessageData
        ltranParams.rspMem = New MessageData

        ltranParams.reqMem.IsLaterOn = TextResources.GetDefaultFlag()
        ltranParams.reqMem.DispatchNote = TextResources.GetDefaultFlag()
        ltranParams.reqMem.IsTakeComm = TextResources.GetDefaultFlag()
        ltranParams.reqMem.DocumentType = TextResources.GetDocTypeClosing()

        Dim lresult As Integer = TransportClient.MasterProcessReq(ltranParams.ReqTag, ltranParams.reqMem, ltranParams.rspMem)
        PosState.zno = CInt(ltranParams.rspMem.ZNum)
        PosState.fisno = CInt(ltranParams.rspMem.ReceiptNum)
        Return lresult
    End Function
    ''' <summary>
    ''' Opens a document whose type comes from GetDocTypeReceipt, carrying WareHouseProcessPermition
    ''' in the Vkn field.
    ''' </summary>
    Public Overrides Function OpenDocumentByVkn(ByVal WareHouseProcessPermition As [String], ByVal WareHouseApplNr As [String], ByVal Vkn As [String], ByVal TCNo As [String], ByVal BelgeNo As [String]) As String
        Dim ltranParams As RequestEnvelope = Nothing
        ltranParams.ReqTag = RequestTags.msgREQ_OpenDocument
        ltranParams.reqMem = New MessageData
        ltranParams.rspMem = New MessageData

        ltranParams.reqMem.IsLaterOn = TextResources.GetDefaultFlag()
        ltranParams.reqMem.DispatchNote = TextResources.GetDefaultFlag()
        ltranParams.reqMem.IsTakeComm = TextResources.GetDefaultFlag()
        ltranParams.reqMem.DocumentType = TextResources.GetDocTypeReceipt()
        ltranParams.reqMem.Vkn = WareHouseProcessPermition

        Dim lresult As Integer = TransportClient.MasterProcessReq(ltranParams.ReqTag, ltranParams.reqMem, ltranParams.rspMem)
        PosState.zno = CInt(ltranParams.rspMem.ZNum)
        PosState.fisno = CInt(ltranParams.rspMem.ReceiptNum)
        Return lresult
    End Function
    ''' <summary>
    ''' Uses GetEcrDeviceToOptions as the document type, the same value the report methods send as
    ''' EcrMode before printing.
    ''' </summary>
    Public Overrides Function OpenVknDocument(ByVal WareHouseProcessPermition As [String], ByVal WareHouseApplNr As [String], ByVal Vkn As [String], ByVal TCNo As [String], ByVal BelgeNo As [String]) As String
        Dim ltranParams As RequestEnvelope = Nothing
        ltranParams.ReqTag = RequestTags.msgREQ_OpenDocument
        ltranParams.reqMem = New MessageData
        ltranParams.rspMem = New MessageData

        ltranParams.reqMem.IsLaterOn = TextResources.GetDefaultFlag()
        ltranParams.reqMem.DispatchNote = TextResources.GetDefaultFlag()
        ltranParams.reqMem.IsTakeComm = TextResources.GetDefaultFlag()
        ltranParams.reqMem.DocumentType = TextResources.GetEcrDeviceToOptions()
        ltranParams.reqMem.Vkn = WareHouseProcessPermition

        Dim lresult As Integer = TransportClient.MasterProcessReq(ltranParams.ReqTag, ltranParams.reqMem, ltranParams.rspMem)
        PosState.zno = CInt(ltranParams.rspMem.ZNum)
        PosState.fisno = CInt(ltranParams.rspMem.ReceiptNum)
        Return lresult
    End Function
    ''' <summary>
    ''' Opens a document of the GetDocTypePromotion type with an amount, a title and a Vkn, then
    ''' records the Z and receipt numbers from the response like the other open calls.
    ''' </summary>
    Public Overrides Function OpenPaymentDocument(ByVal ItemTitle As [String], ByVal VknNo As [String], ByVal Isk_Amount As [String]) As String
        Dim ltranParams As RequestEnvelope = Nothing
        ltranParams.ReqTag = RequestTags.msgREQ_OpenDocument
        ltranParams.reqMem = New MessageData
        ltranParams.rspMem = New MessageData

        ltranParams.reqMem.IsLaterOn = TextResources.GetDefaultFlag()
        ltranParams.reqMem.DispatchNote = TextResources.GetDefaultFlag()
        ltranParams.reqMem.IsTakeComm = TextResources.GetDefaultFlag()
        ltranParams.reqMem.DocumentType = TextResources.GetDocTypePromotion()
        ' Scaled by 100 after CDbl, which parses with the current culture: "12.5" gives 1250 under
        ' a culture that uses a dot as decimal separator.
        ltranParams.reqMem.Amount = CDbl(Isk_Amount) * 100

        Dim utf8 As System.Text.UTF8Encoding = New System.Text.UTF8Encoding
        ' Encoding.GetBytes throws ArgumentNullException for a Nothing string, so ItemTitle must
        ' be set; the UTF-8 bytes and their count are handed to PosState.byte2string to form the
        ' Title text.
        Dim msg As Byte() = utf8.GetBytes(ItemTitle)

        ltranParams.reqMem.Title = PosState.byte2string(msg, msg.Length)
        ltranParams.reqMem.Vkn = VknNo

        Dim lresult As Integer = TransportClient.MasterProcessReq(ltranParams.ReqTag, ltranParams.reqMem, ltranParams.rspMem)
        PosState.zno = CInt(ltranParams.rspMem.ZNum)
        PosState.fisno = CInt(ltranParams.rspMem.ReceiptNum)
        Return lresult
    End Function
    ''' <summary>
    ''' Opens a GetDocTypeOpenSale document; Amount and Commision are each multiplied by 100 after
    ''' CDbl, so "3.75" becomes 375, and BelgeNo is padded to seven characters as OrderNo.
    ''' </summary>
    Public Overrides Function OpenMerchantDocument(ByVal MerchentNo As String, ByVal BelgeNo As String, ByVal Extra As String, ByVal Amount As String, ByVal OwnerName As String, ByVal Commision As String) As String
        Dim ltranParams As RequestEnvelope = Nothing
        ltranParams.ReqTag = RequestTags.msgREQ_OpenDocument
        ltranParams.reqMem = New MessageData
        ltranParams.rspMem = New MessageData

        ltranParams.reqMem.IsLaterOn = TextResources.GetDefaultFlag()
        ltranParams.reqMem.DispatchNote = TextResources.GetDefaultFlag()
        ltranParams.reqMem.IsTakeComm = TextResources.GetDefaultFlag()
        ltranParams.reqMem.DocumentType = TextResources.GetDocTypeOpenSale()
        ltranParams.reqMem.Amount = CDbl(Amount) * 100
        ltranParams.reqMem.OwnerName = OwnerName
        ltranParams.reqMem.MerchantNo = MerchentNo
        ltranParams.reqMem.OrderNo = BelgeNo.PadLeft(7, "0")
        ltranParams.reqMem.Commision = CDbl(Commision) * 100

        Dim lresult As Integer = TransportClient.MasterProcessReq(ltranParams.ReqTag, ltranParams.reqMem, ltranParams.rspMem)
        PosState.zno = CInt(ltranParams.rspMem.ZNum)
        PosState.fisno = CInt(ltranParams.rspMem.ReceiptNum)
        Return lresult
    End Function
    ''' <summary>
    ''' Resets the transport and reports GetAnswer whatever the reset did; the value argument is not
    ''' consulted.
    ''' </summary>
    Public Overrides Function ResetDevice(ByVal value As String) As String
        TransportClient.Reset()
        Return TextResources.GetAnswer()

    End Function
    ''' <summary>
    ''' Sets up the transport, then probes the terminal with an echo request; the echo result
    ''' selects between starting the heartbeat, running the pairing dialog, or falling through to
    ''' the final return.
    ''' </summary>
    Public Overrides Function ConnectTerminal(ByVal type As [String], ByVal port As [String], ByVal baud As [String], ByVal serverip As [String], ByVal serverport As [String]) As String
        Dim result As Integer = -1

        Dim ef As New PortSettings
        ' For RS232 the server address is empty; otherwise the port argument is used as the server
        ' address. IIf evaluates both branches, which is harmless here because both are plain
        ' values.
        Dim serverAddr As String = IIf(type = TextResources.GetOpenRS232(), TextResources.GetEmptyString(), port)
        ef.strSerialPort = port
        ef.strServerAddr = serverAddr
        ' The TCP server port is fixed at 41200 for every connection.
        ef.iServerPort = 41200

        If type = TextResources.GetOpenRS232() Then
            result = TransportClient.Initialize(ConnectionKind.RS232, ef)
        Else
            result = TransportClient.Initialize(ConnectionKind.TCPIP, ef)
        End If
        ' The Integer is tested as a Boolean, so any nonzero Initialize code counts as failure and
        ' is appended to the error text, for example 3 gives that text followed by "3"; only zero
        ' continues to the echo.
        If result Then
            Return TextResources.GetErrorReportText() & result.ToString()
        End If

        ' The echo goes through the shared TranPrms, which gives TranPrms.reqMem a value that
        ' later transaction calls copy from.
        TranPrms.ReqTag = RequestTags.msgREQ_GMP3Echo
        TranPrms.reqMem = New MessageData
        TranPrms.rspMem = New MessageData

        Dim lresult As Integer = TransportClient.MasterProcessReq(TranPrms.ReqTag, TranPrms.reqMem, TranPrms.rspMem)

        ' The heartbeat thread is started only on this branch and on the pairing branch below.
        ' Each start creates a new CancellationTokenSource in g_cancelToken.
        If lresult = TextResources.GetOkcOK() Then
            g_cancelToken = New System.Threading.CancellationTokenSource
            Dim t As CancellationToken = g_cancelToken.Token

            t.Register(Sub() Console.WriteLine(TextResources.GetCancelRequestedText()))

            ' The lambda reads the g_cancelToken field when the thread body starts instead of
            ' capturing the local t, so it watches whichever token source the field holds at that
            ' moment.
            g_Thread = New System.Threading.Thread(New ThreadStart(Sub()
                                                                       RunHeartbeatLoop(g_cancelToken.Token)

                                                                   End Sub))
            ' A background thread does not keep the process alive, so the heartbeat loop ends with
            ' the application even if the token is never cancelled.
            g_Thread.IsBackground = True
            g_Thread.Name = TextResources.GetCancelThread()
            g_Thread.Start()
        ElseIf lresult = TextResources.GetAnswer() Then
            ' Reached when the echo answers with the GetAnswer code; the user is asked whether to
            ' register the device before any pairing request is sent.
            Dim PairAnswer = PosState.AskUser(TextResources.GetRegistrationOfCashRegister())

            If PairAnswer = MsgBoxResult.Yes Then
                Dim ltranParams2 As RequestEnvelope = Nothing
                ltranParams2.ReqTag = RequestTags.msgREQ_GMP3Pair
                ltranParams2.reqMem = New MessageData
                ltranParams2.rspMem = New MessageData
                ' The pair request reuses lresult, so a failed pairing returns the pair code and
                ' no heartbeat thread is started.
                lresult = TransportClient.MasterProcessReq(ltranParams2.ReqTag, ltranParams2.reqMem, ltranParams2.rspMem)

                If lresult <> TextResources.GetOkcOK() Then
                    Return lresult
                End If


            Else
                ' Declining the dialog returns the GetRegistrationOkc text without pairing and
                ' without a heartbeat thread.
                Return TextResources.GetRegistrationOkc()
            End If

            ' After a successful pairing the heartbeat is started exactly as on the echo-OK
            ' branch, with a new token source stored in the field.
            g_cancelToken = New System.Threading.CancellationTokenSource
            Dim t As CancellationToken = g_cancelToken.Token

            t.Register(Sub() Console.WriteLine(TextResources.GetCancelRequestedText()))

            g_Thread = New System.Threading.Thread(New ThreadStart(Sub()
                                                                       RunHeartbeatLoop(g_cancelToken.Token)

                                                                   End Sub))
            g_Thread.IsBackground = True
            g_Thread.Name = TextResources.GetCancelThread()
            g_Thread.Start()

            Return TextResources.GetAnswer()
        End If
        ' Any other echo result lands here: no heartbeat, no pairing, and the caller still gets
        ' GetAnswer.
        Return TextResources.GetAnswer()
    End Function
    Public Overrides Function GetLastZNum() As String
        ' Returns the Z number cached by the most recent open, transaction or batch call that
        ' updated PosState.
        Return PosState.zno.ToString()
    End Function
    Public Overrides Function GetLastFisNum() As String

        ' Returns the receipt number cached in PosState by the most recent call that updated it.
        Return PosState.fisno.ToString()
    End Function
    ''' <summary>
    ''' Asks the terminal about one receipt; PosState is not updated and only the result code comes
    ''' back.
    ''' </summary>
    Public Overrides Function QueryReceipt(ByVal ref_no As String, ByVal tran_id As String, ByVal app_log As String) As String
        Dim ltranParams As RequestEnvelope = Nothing
        ltranParams.ReqTag = RequestTags.msgREQ_ReceiptInq
        ltranParams.reqMem = New MessageData
        ltranParams.rspMem = New MessageData
        ' Zero-padded to the widths the request uses: ref_no "12" becomes "0012" and tran_id "345"
        ' becomes "000345"; longer values are sent unchanged.
        ltranParams.reqMem.ZNum = ref_no.PadLeft(4, "0")
        ltranParams.reqMem.ReceiptNum = tran_id.PadLeft(6, "0")


        Dim lresult As Integer = TransportClient.MasterProcessReq(ltranParams.ReqTag, ltranParams.reqMem, ltranParams.rspMem)
        Return lresult

    End Function
    ''' <summary>
    ''' Sends a DoTran with the GetSuccessfulTran process type and the GetOkcOK text as TranId;
    ''' ItemName is copied from TranPrms.reqMem, which throws a NullReferenceException if no call
    ''' has filled TranPrms yet.
    ''' </summary>
    Public Overrides Function ProcessTransaction() As String
        Dim ltranParams As RequestEnvelope = Nothing
        ltranParams.ReqTag = RequestTags.msgREQ_DoTran
        ltranParams.reqMem = New MessageData
        ltranParams.rspMem = New MessageData

        ltranParams.reqMem.ProcessType = TextResources.GetSuccessfulTran()
        ltranParams.reqMem.TranId = TextResources.GetOkcOK()
        ltranParams.reqMem.ItemName = TranPrms.reqMem.ItemName
        Dim lresult As Integer = TransportClient.MasterProcessReq(ltranParams.ReqTag, ltranParams.reqMem, ltranParams.rspMem)
        PosState.zno = CInt(ltranParams.rspMem.ZNum)
        PosState.fisno = CInt(ltranParams.rspMem.ReceiptNum)
        Return lresult
    End Function
    ''' <summary>
    ''' Sends the DoTran and then always sends CloseDocument, whatever the first result was;
    ''' PosState is filled from the DoTran response, and only the close result is returned.
    ''' </summary>
    Public Overrides Function ProcessTransactionAndClose() As String
        Dim ltranParams As RequestEnvelope = Nothing
        ltranParams.ReqTag = RequestTags.msgREQ_DoTran
        ltranParams.reqMem = New MessageData
        ltranParams.rspMem = New MessageData

        ltranParams.reqMem.ProcessType = TextResources.GetFinishActiveDocumentSuccessful()
        ltranParams.reqMem.TranId = TextResources.GetOkcOK()
        ltranParams.reqMem.ItemName = TranPrms.reqMem.ItemName
        Dim lresult As Integer = TransportClient.MasterProcessReq(ltranParams.ReqTag, ltranParams.reqMem, ltranParams.rspMem)

        Dim ltranParams2 As RequestEnvelope = Nothing
        ltranParams2.ReqTag = RequestTags.msgREQ_CloseDocument
        ltranParams2.reqMem = New MessageData
        ltranParams2.rspMem = New MessageData
        Dim lresult2 As Integer = TransportClient.MasterProcessReq(ltranParams2.ReqTag, ltranParams2.reqMem, ltranParams2.rspMem)
        PosState.zno = CInt(ltranParams.rspMem.ZNum)
        PosState.fisno = CInt(ltranParams.rspMem.ReceiptNum)
        Return lresult2
    End Function
    ''' <summary>
    ''' Closes the current document with an empty request; unlike the open and transaction calls it
    ''' leaves PosState untouched.
    ''' </summary>
    Public Overrides Function CloseDocument() As String
        Dim ltranParams As RequestEnvelope = Nothing
        ltranParams.ReqTag = RequestTags.msgREQ_CloseDocument
        ltranParams.reqMem = New MessageData
        ltranParams.rspMem = New MessageData

        Dim lresult2 As Integer = TransportClient.MasterProcessReq(ltranParams.ReqTag, ltranParams.reqMem, ltranParams.rspMem)
        Return lresult2
    End Function
    ''' <summary>
    ''' Builds and sends a batch of exactly one sale record; the record layout matches each record
    ''' SendProductBatch writes, with all field values taken from this call's arguments instead of
    ''' the queue.
    ''' </summary>
    Public Overrides Function SendBatchTransaction(ByVal ProductText As [String], ByVal Barkod As [String], ByVal Miktar As [String], ByVal DepartmanId As [String], ByVal Fiyat As [String], ByVal Isk_Amount As [String], ByVal PriceUnit As [String], ByVal Extra1 As [String], ByVal Extra2 As [String]) As String
        TranPrms.ReqTag = RequestTags.msgREQ_BatchTran
        TranPrms.reqMem = New MessageData
        TranPrms.rspMem = New MessageData

        Dim BatchDetails As String = TextResources.GetEmptyString()
        Dim BatchItemsCount = 1

        ' The record opens with the batch-start separator and the GetOkcOK text, and every
        ' following field is closed by getSeperatorBatchFields, so the field order here has to
        ' match what the terminal parses.
        BatchDetails = BatchDetails & TextResources.getSeperatorBatchStarts()
        BatchDetails = BatchDetails & TextResources.GetOkcOK()
        BatchDetails = BatchDetails & TextResources.getSeperatorBatchFields()
        BatchDetails = BatchDetails & TextResources.GetSingleBatchTran()
        BatchDetails = BatchDetails & TextResources.GetNormalSaleBatchTran()
        BatchDetails = BatchDetails & TextResources.getSeperatorBatchFields()
        BatchDetails = BatchDetails & TextResources.GetDepartmentTag()
        ' DepartmanId is padded to two characters: "3" becomes "03".
        BatchDetails = BatchDetails & DepartmanId.PadLeft(2, "0")
        BatchDetails = BatchDetails & TextResources.getSeperatorBatchFields()
        BatchDetails = BatchDetails & TextResources.GetBarcodeField()
        BatchDetails = If(BatchDetails Is Nothing, (TextResources.GetEmptyString()), BatchDetails)
        BatchDetails = BatchDetails & TextResources.getSeperatorBatchFields()
        BatchDetails = BatchDetails & TextResources.GetProductName()
        BatchDetails = If(BatchDetails Is Nothing, (TextResources.GetEmptyString()), BatchDetails)
        BatchDetails = BatchDetails & TextResources.getSeperatorBatchFields()
        BatchDetails = BatchDetails & TextResources.GetPriceunit()
        BatchDetails = BatchDetails & TextResources.GetAdetqter()
        BatchDetails = BatchDetails & TextResources.getSeperatorBatchFields()
        BatchDetails = BatchDetails & TextResources.GetQuantityTag()
        BatchDetails = BatchDetails & (Convert.ToString((Convert.ToDouble(Miktar) * 1000))).PadLeft(8, "0")
        BatchDetails = BatchDetails & TextResources.getSeperatorBatchFields()
        BatchDetails = BatchDetails & TextResources.GetPriceOfProduct()
        ' The price is multiplied by 100 and padded to ten characters: "12.5" becomes
        ' "0000001250". A result with a fraction keeps it, so "0.125" gives 12.5 and the text
        ' "00000012.5".
        BatchDetails = BatchDetails & (Convert.ToString((Convert.ToDouble(Fiyat) * 100))).PadLeft(10, "0")
        BatchDetails = BatchDetails & TextResources.getSeperatorBatchFields()
        BatchDetails = BatchDetails & TextResources.GetDiscountRate()
        BatchDetails = If(BatchDetails Is Nothing, (TextResources.GetEmptyString()), BatchDetails)
        BatchDetails = BatchDetails & TextResources.getSeperatorBatchFields()
        BatchDetails = BatchDetails & TextResources.GetChargeRate()
        BatchDetails = If(BatchDetails Is Nothing, (TextResources.GetEmptyString()), BatchDetails)
        BatchDetails = BatchDetails & TextResources.getSeperatorBatchFields()
        BatchDetails = BatchDetails & TextResources.GetProductTextTag()
        Dim utf8 As System.Text.UTF8Encoding = New System.Text.UTF8Encoding
        Dim msg As Byte() = utf8.GetBytes(ProductText)

        ' The product text is UTF-8 encoded and turned into field text by PosState.byte2string; a
        ' Nothing ProductText throws in GetBytes.
        BatchDetails = BatchDetails & PosState.byte2string(msg, msg.Length)
        BatchDetails = BatchDetails & TextResources.getSeperatorBatchFields()
        BatchDetails = BatchDetails & TextResources.getDepartmanTranCode()
        BatchDetails = If(BatchDetails Is Nothing, (TextResources.GetEmptyString()), BatchDetails)
        BatchDetails = BatchDetails & TextResources.getSeperatorBatchFields()
        BatchDetails = BatchDetails & TextResources.GetOpenKeys()
        BatchDetails = If(BatchDetails Is Nothing, (TextResources.GetEmptyString()), BatchDetails)
        BatchDetails = BatchDetails & TextResources.getSeperatorBatchFields()
        BatchDetails = BatchDetails & TextResources.GetReservedField()
        BatchDetails = BatchDetails & TextResources.getSeperatorBatchFields()
        ' The batch-end separator closes the record before the trailing separators are added.
        BatchDetails = BatchDetails & TextResources.getSeperatorBatchEnds()

        ' BatchItemsCount is fixed at 1 in this method, so the two extra field separators that
        ' follow the records are always appended.
        If BatchItemsCount > 0 Then
            BatchDetails = BatchDetails & TextResources.getSeperatorBatchFields()
            BatchDetails = BatchDetails & TextResources.getSeperatorBatchFields()
        End If

        ' The count travels as text alongside the concatenated record string.
        TranPrms.reqMem.BatchItemsCount = BatchItemsCount.ToString
        TranPrms.reqMem.BatchItemsDetail = BatchDetails

        Dim lresult As Integer = TransportClient.MasterProcessReq(TranPrms.ReqTag, TranPrms.reqMem, TranPrms.rspMem)
        ' The batch response carries Z and receipt numbers, which are cached in PosState like an
        ' open document call.
        PosState.zno = CInt(TranPrms.rspMem.ZNum)
        PosState.fisno = CInt(TranPrms.rspMem.ReceiptNum)
        Return lresult
    End Function
    ''' <summary>
    ''' Appends one product to the queue: ReDim Preserve resizes the array to urunlistesisatir + 1
    ''' slots, so with two items queued it becomes indices 0 to 2 and the new item goes into slot 2
    ''' before the count rises to 3. After a successful send the count is zero again, and the next
    ''' add shrinks the array back to one slot.
    ''' </summary>
    Public Function AddProductItem(ByVal ProductText As [String], ByVal Barkod As [String], ByVal Miktar As [String], ByVal DepartmanId As [String], ByVal Fiyat As [String], ByVal Isk_Amount As [String], ByVal Extra1 As [String], ByVal Extra2 As [String]) As String
        ReDim Preserve urunlistesi(urunlistesisatir)

        urunlistesi(urunlistesisatir).SatirNo = urunlistesisatir
        urunlistesi(urunlistesisatir).Barkod = Barkod
        urunlistesi(urunlistesisatir).UrunAdi = ProductText
        urunlistesi(urunlistesisatir).Fiyat = Fiyat
        urunlistesi(urunlistesisatir).Miktar = Miktar
        urunlistesi(urunlistesisatir).DepartmanId = DepartmanId

        urunlistesisatir += 1
        Return TextResources.GetAnswer()

    End Function
    ''' <summary>
    ''' Sends the queued products as one batch request using TranPrms; PosState is not updated here,
    ''' unlike SendBatchTransaction.
    ''' </summary>
    Public Overrides Function SendProductBatch() As String

        TranPrms.ReqTag = RequestTags.msgREQ_BatchTran
        TranPrms.reqMem = New MessageData
        TranPrms.rspMem = New MessageData

        Dim BatchDetails As String = TextResources.GetEmptyString()
        ' At most 100 records go into one request: with 130 queued, only indices 0 to 99 are sent.
        Dim BatchItemsCount = If((urunlistesisatir > 100), 100, urunlistesisatir)
        Dim lresult As Integer

        ' With nothing queued the loop does not run and urunlistesi is never indexed, so an empty
        ' queue sends a count of "0" and an empty detail string.
        For i As Integer = 0 To BatchItemsCount - 1
            BatchDetails = BatchDetails & TextResources.getSeperatorBatchStarts()
            BatchDetails = BatchDetails & TextResources.GetOkcOK()
            BatchDetails = BatchDetails & TextResources.getSeperatorBatchFields()
            BatchDetails = BatchDetails & TextResources.GetSingleBatchTran()
            BatchDetails = BatchDetails & TextResources.GetNormalSaleBatchTran()
            BatchDetails = BatchDetails & TextResources.getSeperatorBatchFields()
            BatchDetails = BatchDetails & TextResources.GetDepartmentTag()
            ' A queued DepartmanId of Nothing throws here, since PadLeft is called on it directly.
            BatchDetails = BatchDetails & urunlistesi(i).DepartmanId.PadLeft(2, "0")
            BatchDetails = BatchDetails & TextResources.getSeperatorBatchFields()
            BatchDetails = BatchDetails & TextResources.GetBarcodeField()
            BatchDetails = If(BatchDetails Is Nothing, (TextResources.GetEmptyString()), BatchDetails)
            BatchDetails = BatchDetails & TextResources.getSeperatorBatchFields()
            BatchDetails = BatchDetails & TextResources.GetProductName()
            BatchDetails = If(BatchDetails Is Nothing, (TextResources.GetEmptyString()), BatchDetails)
            BatchDetails = BatchDetails & TextResources.getSeperatorBatchFields()
            BatchDetails = BatchDetails & TextResources.GetPriceunit()
            BatchDetails = BatchDetails & TextResources.GetAdetqter()
            BatchDetails = BatchDetails & TextResources.getSeperatorBatchFields()
            BatchDetails = BatchDetails & TextResources.GetQuantityTag()
            ' Same scaling as the single-item path: a queued Miktar of "2" becomes 2000 and then
            ' "00002000".
            BatchDetails = BatchDetails & (Convert.ToString((Convert.ToDouble(urunlistesi(i).Miktar) * 1000))).PadLeft(8, "0")
            BatchDetails = BatchDetails & TextResources.getSeperatorBatchFields()
            BatchDetails = BatchDetails & TextResources.GetPriceOfProduct()
            ' A queued Fiyat of "12.5" becomes 1250 and then "0000001250".
            BatchDetails = BatchDetails & (Convert.ToString((Convert.ToDouble(urunlistesi(i).Fiyat) * 100))).PadLeft(10, "0")
            BatchDetails = BatchDetails & TextResources.getSeperatorBatchFields()
            BatchDetails = BatchDetails & TextResources.GetDiscountRate()
            BatchDetails = If(BatchDetails Is Nothing, (TextResources.GetEmptyString()), BatchDetails)
            BatchDetails = BatchDetails & TextResources.getSeperatorBatchFields()
            BatchDetails = BatchDetails & TextResources.GetChargeRate()
            BatchDetails = If(BatchDetails Is Nothing, (TextResources.GetEmptyString()), BatchDetails)
            BatchDetails = BatchDetails & TextResources.getSeperatorBatchFields()
            BatchDetails = BatchDetails & TextResources.GetProductTextTag()
            Dim utf8 As System.Text.UTF8Encoding = New System.Text.UTF8Encoding
            Dim msg As Byte() = utf8.GetBytes(urunlistesi(i).UrunAdi)

            BatchDetails = BatchDetails & PosState.byte2string(msg, msg.Length)
            BatchDetails = BatchDetails & TextResources.getSeperatorBatchFields()
            BatchDetails = BatchDetails & TextResources.getDepartmanTranCode()
            BatchDetails = If(BatchDetails Is Nothing, (TextResources.GetEmptyString()), BatchDetails)
            BatchDetails = BatchDetails & TextResources.getSeperatorBatchFields()
            BatchDetails = BatchDetails & TextResources.GetOpenKeys()
            BatchDetails = If(BatchDetails Is Nothing, (TextResources.GetEmptyString()), BatchDetails)
            BatchDetails = BatchDetails & TextResources.getSeperatorBatchFields()
            BatchDetails = BatchDetails & TextResources.GetReservedField()
            BatchDetails = BatchDetails & TextResources.getSeperatorBatchFields()
            BatchDetails = BatchDetails & TextResources.getSeperatorBatchEnds()

        Next
        ' The two closing field separators are added only when at least one record was written.
        If BatchItemsCount > 0 Then
            BatchDetails = BatchDetails & TextResources.getSeperatorBatchFields()
            BatchDetails = BatchDetails & TextResources.getSeperatorBatchFields()
        End If

        TranPrms.reqMem.BatchItemsCount = BatchItemsCount.ToString
        TranPrms.reqMem.BatchItemsDetail = BatchDetails
        lresult = TransportClient.MasterProcessReq(TranPrms.ReqTag, TranPrms.reqMem, TranPrms.rspMem)
        ' A GetAnswer result resets the count to zero, which also leaves out any items beyond the
        ' first 100; on any other result the queue is kept, so a repeated call sends the same
        ' items again.
        If lresult = TextResources.GetAnswer() Then urunlistesisatir = 0

        Return lresult

    End Function
    ''' <summary>
    ''' Single-record batch like SendBatchTransaction, except the department tag carries the default
    ''' flag and the padded DepartmanId is written right after the charge-rate tag instead.
    ''' </summary>
    Public Overrides Function SendBatchPayment(ByVal ProductText As [String], ByVal Barkod As [String], ByVal Miktar As [String], ByVal DepartmanId As [String], ByVal Fiyat As [String], ByVal Isk_Amount As [String], ByVal PriceUnit As [String]) As String
        TranPrms.ReqTag = RequestTags.msgREQ_BatchTran
        TranPrms.reqMem = New MessageData
        TranPrms.rspMem = New MessageData

        Dim BatchDetails As String = TextResources.GetEmptyString()
        Dim BatchItemsCount = 1

        BatchDetails = BatchDetails & TextResources.getSeperatorBatchStarts()
        BatchDetails = BatchDetails & TextResources.GetOkcOK()
        BatchDetails = BatchDetails & TextResources.getSeperatorBatchFields()
        BatchDetails = BatchDetails & TextResources.GetSingleBatchTran()
        BatchDetails = BatchDetails & TextResources.GetNormalSaleBatchTran()
        BatchDetails = BatchDetails & TextResources.getSeperatorBatchFields()
        BatchDetails = BatchDetails & TextResources.GetDepartmentTag()
        BatchDetails = BatchDetails & TextResources.GetDefaultFlag()
        BatchDetails = BatchDetails & TextResources.getSeperatorBatchFields()
        BatchDetails = BatchDetails & TextResources.GetBarcodeField()
        BatchDetails = If(BatchDetails Is Nothing, (TextResources.GetEmptyString()), BatchDetails)
        BatchDetails = BatchDetails & TextResources.getSeperatorBatchFields()
        BatchDetails = BatchDetails & TextResources.GetProductName()
        BatchDetails = If(BatchDetails Is Nothing, (TextResources.GetEmptyString()), BatchDetails)
        BatchDetails = BatchDetails & TextResources.getSeperatorBatchFields()
        BatchDetails = BatchDetails & TextResources.GetPriceunit()
        BatchDetails = BatchDetails & TextResources.GetAdetqter()
        BatchDetails = BatchDetails & TextResources.getSeperatorBatchFields()
        BatchDetails = BatchDetails & TextResources.GetQuantityTag()
        BatchDetails = BatchDetails & (Convert.ToString((Convert.ToDouble(Miktar) * 1000))).PadLeft(8, "0")
        BatchDetails = BatchDetails & TextResources.getSeperatorBatchFields()
        BatchDetails = BatchDetails & TextResources.GetPriceOfProduct()
        BatchDetails = BatchDetails & (Convert.ToString((Convert.ToDouble(Fiyat) * 100))).PadLeft(10, "0")
        BatchDetails = BatchDetails & TextResources.getSeperatorBatchFields()
        BatchDetails = BatchDetails & TextResources.GetDiscountRate()
        BatchDetails = If(BatchDetails Is Nothing, (TextResources.GetEmptyString()), BatchDetails)
        BatchDetails = BatchDetails & TextResources.getSeperatorBatchFields()
        BatchDetails = BatchDetails & TextResources.GetChargeRate()
        ' Padded to two characters here as well: "7" becomes "07".
        BatchDetails = BatchDetails & DepartmanId.PadLeft(2, "0")
        BatchDetails = BatchDetails & TextResources.getSeperatorBatchFields()
        BatchDetails = BatchDetails & TextResources.GetProductTextTag()
        Dim utf8 As System.Text.UTF8Encoding = New System.Text.UTF8Encoding
        Dim msg As Byte() = utf8.GetBytes(ProductText)

        BatchDetails = BatchDetails & PosState.byte2string(msg, msg.Length)
        BatchDetails = BatchDetails & TextResources.getSeperatorBatchFields()
        BatchDetails = BatchDetails & TextResources.getDepartmanTranCode()
        BatchDetails = If(BatchDetails Is Nothing, (TextResources.GetEmptyString()), BatchDetails)
        BatchDetails = BatchDetails & TextResources.getSeperatorBatchFields()
        BatchDetails = BatchDetails & TextResources.GetOpenKeys()
        BatchDetails = If(BatchDetails Is Nothing, (TextResources.GetEmptyString()), BatchDetails)
        BatchDetails = BatchDetails & TextResources.getSeperatorBatchFields()
        BatchDetails = BatchDetails & TextResources.GetReservedField()
        BatchDetails = BatchDetails & TextResources.getSeperatorBatchFields()
        BatchDetails = BatchDetails & TextResources.getSeperatorBatchEnds()

        If BatchItemsCount > 0 Then
            BatchDetails = BatchDetails & TextResources.getSeperatorBatchFields()
            BatchDetails = BatchDetails & TextResources.getSeperatorBatchFields()
        End If

        TranPrms.reqMem.BatchItemsCount = BatchItemsCount.ToString
        TranPrms.reqMem.BatchItemsDetail = BatchDetails

        Dim lresult As Integer = TransportClient.MasterProcessReq(TranPrms.ReqTag, TranPrms.reqMem, TranPrms.rspMem)
        PosState.zno = CInt(TranPrms.rspMem.ZNum)
        PosState.fisno = CInt(TranPrms.rspMem.ReceiptNum)
        Return lresult
    End Function
    ''' <summary>
    ''' Sends the cashier id and password in one request and returns the terminal's code without
    ''' touching PosState.
    ''' </summary>
    Public Overrides Function LoginCashier(ByVal CashierId As String, ByVal Password As String) As String
        Dim ltranParams As RequestEnvelope = Nothing
        ltranParams.ReqTag = RequestTags.msgREQ_CashierLogin
        ltranParams.reqMem = New MessageData
        ltranParams.rspMem = New MessageData
        ltranParams.reqMem.CashierId = CashierId
        ltranParams.reqMem.CashierPwd = Password
        Dim lresult As Integer = TransportClient.MasterProcessReq(ltranParams.ReqTag, ltranParams.reqMem, ltranParams.rspMem)
        Return lresult
    End Function
    ''' <summary>
    ''' Sends an empty logout request and returns its code.
    ''' </summary>
    Public Overrides Function LogoutCashier() As String
        Dim ltranParams As RequestEnvelope = Nothing
        ltranParams.ReqTag = RequestTags.msgREQ_CashierLogout
        ltranParams.reqMem = New MessageData
        ltranParams.rspMem = New MessageData
        Dim lresult As Integer = TransportClient.MasterProcessReq(ltranParams.ReqTag, ltranParams.reqMem, ltranParams.rspMem)
        Return lresult
    End Function
    ''' <summary>
    ''' Like ProcessTransaction but with the GetTranByIdType process type and the caller's TranId;
    ''' ItemName still comes from TranPrms.reqMem.
    ''' </summary>
    Public Overrides Function ProcessTransactionById(ByVal TranId As [String]) As String
        Dim ltranParams As RequestEnvelope = Nothing
        ltranParams.ReqTag = RequestTags.msgREQ_DoTran
        ltranParams.reqMem = New MessageData
        ltranParams.rspMem = New MessageData
        ltranParams.reqMem.ProcessType = TextResources.GetTranByIdType()
        ltranParams.reqMem.TranId = TranId
        ltranParams.reqMem.ItemName = TranPrms.reqMem.ItemName

        Dim lresult As Integer = TransportClient.MasterProcessReq(ltranParams.ReqTag, ltranParams.reqMem, ltranParams.rspMem)
        PosState.zno = CInt(ltranParams.rspMem.ZNum)
        PosState.fisno = CInt(ltranParams.rspMem.ReceiptNum)
        Return lresult
    End Function
    ''' <summary>
    ''' Sends a DoTran with the rate process type; TranId and ItemName are copied from
    ''' TranPrms.reqMem, so they reflect the last request built in that shared envelope.
    ''' </summary>
    Public Overrides Function SetTransactionRate(ByVal Rate As [String], ByVal Extra As [String]) As String
        Dim ltranParams As RequestEnvelope = Nothing
        ltranParams.ReqTag = RequestTags.msgREQ_DoTran
        ltranParams.reqMem = New MessageData
        ltranParams.rspMem = New MessageData
        ltranParams.reqMem.ProcessType = TextResources.GetRateTranType()

        ' The rate is multiplied by 100 and padded to six characters: "18" gives "001800" and
        ' "7.5" gives "000750"; CStr formats the number with the current culture.
        ltranParams.reqMem.Rate = CStr(CDbl(Rate) * 100).PadLeft(6, "0")
        ltranParams.reqMem.TranId = TranPrms.reqMem.TranId
        ltranParams.reqMem.ItemName = TranPrms.reqMem.ItemName
        Dim lresult As Integer = TransportClient.MasterProcessReq(ltranParams.ReqTag, ltranParams.reqMem, ltranParams.rspMem)

        PosState.zno = CInt(ltranParams.rspMem.ZNum)
        PosState.fisno = CInt(ltranParams.rspMem.ReceiptNum)
        Return lresult
    End Function
    ''' <summary>
    ''' Sends a DoTran with the amount process type, taking TranId and ItemName from TranPrms.reqMem
    ''' as the rate calls do.
    ''' </summary>
    Public Overrides Function SetTransactionAmount(ByVal Amount As [String], ByVal Extra As [String]) As String
        Dim ltranParams As RequestEnvelope = Nothing
        ltranParams.ReqTag = RequestTags.msgREQ_DoTran
        ltranParams.reqMem = New MessageData
        ltranParams.rspMem = New MessageData
        ltranParams.reqMem.ProcessType = TextResources.GetAmountTranType()

        ' "25.5" becomes 2550 and then "002550"; PadLeft never trims, so "10000" becomes 1000000
        ' and is sent as seven characters.
        ltranParams.reqMem.Amount = CStr(CDbl(Amount) * 100).PadLeft(6, "0")
        ltranParams.reqMem.ItemName = TranPrms.reqMem.ItemName
        ltranParams.reqMem.TranId = TranPrms.reqMem.TranId
        Dim lresult As Integer = TransportClient.MasterProcessReq(ltranParams.ReqTag, ltranParams.reqMem, ltranParams.rspMem)
        PosState.zno = CInt(ltranParams.rspMem.ZNum)
        PosState.fisno = CInt(ltranParams.rspMem.ReceiptNum)
        Return lresult

    End Function
    ''' <summary>
    ''' Builds the same request as SetTransactionAmount: amount process type, amount scaled by 100
    ''' and padded to six, ItemName and TranId from TranPrms.reqMem.
    ''' </summary>
    Public Overrides Function ProcessAmountTransaction(ByVal Amount As [String]) As String
        Dim ltranParams As RequestEnvelope = Nothing
        ltranParams.ReqTag = RequestTags.msgREQ_DoTran
        ltranParams.reqMem = New MessageData
        ltranParams.rspMem = New MessageData
        ltranParams.reqMem.ProcessType = TextResources.GetAmountTranType()

        ltranParams.reqMem.Amount = CStr(CDbl(Amount) * 100).PadLeft(6, "0")
        ltranParams.reqMem.ItemName = TranPrms.reqMem.ItemName
        ltranParams.reqMem.TranId = TranPrms.reqMem.TranId
        Dim lresult As Integer = TransportClient.MasterProcessReq(ltranParams.ReqTag, ltranParams.reqMem, ltranParams.rspMem)
        PosState.zno = CInt(ltranParams.rspMem.ZNum)
        PosState.fisno = CInt(ltranParams.rspMem.ReceiptNum)
        Return lresult
    End Function
    ''' <summary>
    ''' Builds the same request as SetTransactionRate, with the rate scaled by 100 and padded to six
    ''' characters.
    ''' </summary>
    Public Overrides Function SetRateTransaction(ByVal Rate As [String]) As String
        Dim ltranParams As RequestEnvelope = Nothing
        ltranParams.ReqTag = RequestTags.msgREQ_DoTran
        ltranParams.reqMem = New MessageData
        ltranParams.rspMem = New MessageData
        ltranParams.reqMem.ProcessType = TextResources.GetRateTranType()

        ltranParams.reqMem.Rate = CStr(CDbl(Rate) * 100).PadLeft(6, "0")
        ltranParams.reqMem.TranId = TranPrms.reqMem.TranId
        ltranParams.reqMem.ItemName = TranPrms.reqMem.ItemName
        Dim lresult As Integer = TransportClient.MasterProcessReq(ltranParams.ReqTag, ltranParams.reqMem, ltranParams.rspMem)
        PosState.zno = CInt(ltranParams.rspMem.ZNum)
        PosState.fisno = CInt(ltranParams.rspMem.ReceiptNum)
        Return lresult
    End Function
    ''' <summary>
    ''' Every report method runs in two steps: switch the terminal mode through TranPrms, whose
    ''' result is not checked, then send a PrintReport request and return that request's code alone.
    ''' </summary>
    Public Overrides Function PrintZReport() As String
        TranPrms.ReqTag = RequestTags.msgREQ_ChangeEcrMode
        TranPrms.reqMem = New MessageData
        TranPrms.rspMem = New MessageData
        TranPrms.reqMem.EcrMode = TextResources.GetEcrDeviceToOptions()
        TransportClient.MasterProcessReq(TranPrms.ReqTag, TranPrms.reqMem, TranPrms.rspMem)


        Dim ltranParams As RequestEnvelope = Nothing
        ltranParams.ReqTag = RequestTags.msgREQ_PrintReport
        ltranParams.reqMem = New MessageData
        ltranParams.rspMem = New MessageData
        ' The constant is inserted into the GetSetElectronicJournalToOptions template with
        ' String.Format, and each report method passes its own constant to pick the report.
        ltranParams.reqMem.ReportType = String.Format(TextResources.GetSetElectronicJournalToOptions(), 1048576)
        Dim lresult As Integer = TransportClient.MasterProcessReq(ltranParams.ReqTag, ltranParams.reqMem, ltranParams.rspMem)
        Return lresult

    End Function
    ''' <summary>
    ''' Same two steps as PrintZReport, with a different constant in the report type.
    ''' </summary>
    Public Overrides Function PrintXReport() As String
        TranPrms.ReqTag = RequestTags.msgREQ_ChangeEcrMode
        TranPrms.reqMem = New MessageData
        TranPrms.rspMem = New MessageData
        TranPrms.reqMem.EcrMode = TextResources.GetEcrDeviceToOptions()
        TransportClient.MasterProcessReq(TranPrms.ReqTag, TranPrms.reqMem, TranPrms.rspMem)


        Dim ltranParams As RequestEnvelope = Nothing
        ltranParams.ReqTag = RequestTags.msgREQ_PrintReport
        ltranParams.reqMem = New MessageData
        ltranParams.rspMem = New MessageData
        ltranParams.reqMem.ReportType = String.Format(TextResources.GetSetElectronicJournalToOptions(), 2097152)
        Dim lresult As Integer = TransportClient.MasterProcessReq(ltranParams.ReqTag, ltranParams.reqMem, ltranParams.rspMem)
        Return lresult


    End Function
    ''' <summary>
    ''' Same two steps, selecting the report through its own format argument.
    ''' </summary>
    Public Overrides Function PrintDailyReport(ByVal Value As [String]) As String
        TranPrms.ReqTag = RequestTags.msgREQ_ChangeEcrMode
        TranPrms.reqMem = New MessageData
        TranPrms.rspMem = New MessageData
        TranPrms.reqMem.EcrMode = TextResources.GetEcrDeviceToOptions()
        TransportClient.MasterProcessReq(TranPrms.ReqTag, TranPrms.reqMem, TranPrms.rspMem)

        Dim ltranParams As RequestEnvelope = Nothing
        ltranParams.ReqTag = RequestTags.msgREQ_PrintReport
        ltranParams.reqMem = New MessageData
        ltranParams.rspMem = New MessageData

        ltranParams.reqMem.ReportType = String.Format(TextResources.GetSetElectronicJournalToOptions(), 5242880)
        Dim lresult As Integer = TransportClient.MasterProcessReq(ltranParams.ReqTag, ltranParams.reqMem, ltranParams.rspMem)
        Return lresult
    End Function
    ''' <summary>
    ''' Same two steps, with a start and end date sent alongside the report type; the start and end
    ''' times come from TextResources.
    ''' </summary>
    Public Overrides Function PrintDateRangeReport(ByVal Start_Date As String, ByVal End_Date As String, ByVal Start_Time As String) As String
        TranPrms.ReqTag = RequestTags.msgREQ_ChangeEcrMode
        TranPrms.reqMem = New MessageData
        TranPrms.rspMem = New MessageData
        TranPrms.reqMem.EcrMode = TextResources.GetEcrDeviceToOptions()
        TransportClient.MasterProcessReq(TranPrms.ReqTag, TranPrms.reqMem, TranPrms.rspMem)

        Dim ltranParams As RequestEnvelope = Nothing
        ltranParams.ReqTag = RequestTags.msgREQ_PrintReport
        ltranParams.reqMem = New MessageData
        ltranParams.rspMem = New MessageData
        ' Convert.ToDateTime parses with the current culture and throws FormatException for text
        ' it cannot read; the parsed date is reformatted with getOKCPrTranFormat.
        ltranParams.reqMem.StartDate = Convert.ToDateTime(Start_Date).ToString(TextResources.getOKCPrTranFormat())
        ltranParams.reqMem.EndDate = Convert.ToDateTime(End_Date).ToString(TextResources.getOKCPrTranFormat())
        ltranParams.reqMem.StartTime = TextResources.getStartTime()
        ltranParams.reqMem.EndTime = TextResources.getEndTime()

        ltranParams.reqMem.ReportType = String.Format(TextResources.GetSetElectronicJournalToOptions(), 3342337)
        Dim lresult As Integer = TransportClient.MasterProcessReq(ltranParams.ReqTag, ltranParams.reqMem, ltranParams.rspMem)
        Return lresult


    End Function
    ''' <summary>
    ''' Same two steps, limited to a range of Z numbers.
    ''' </summary>
    Public Overrides Function PrintZRangeReport(ByVal StartZNum As [String], ByVal EndZNum As [String], ByVal ProcessType_Z_RAPORU As [String], ByVal ProcessType_SORGULAMA As [String], ByVal Start_Time As [String]) As String
        TranPrms.ReqTag = RequestTags.msgREQ_ChangeEcrMode
        TranPrms.reqMem = New MessageData
        TranPrms.rspMem = New MessageData
        TranPrms.reqMem.EcrMode = TextResources.GetEcrDeviceToOptions()
        TransportClient.MasterProcessReq(TranPrms.ReqTag, TranPrms.reqMem, TranPrms.rspMem)

        Dim ltranParams As RequestEnvelope = Nothing
        ltranParams.ReqTag = RequestTags.msgREQ_PrintReport
        ltranParams.reqMem = New MessageData
        ltranParams.rspMem = New MessageData
        ' Z numbers are padded to four characters: "7" becomes "0007".
        ltranParams.reqMem.StartZNo = StartZNum.PadLeft(4, "0")
        ltranParams.reqMem.EndZNo = EndZNum.PadLeft(4, "0")


        ltranParams.reqMem.ReportType = String.Format(TextResources.GetSetElectronicJournalToOptions(), 3342338)
        Dim lresult As Integer = TransportClient.MasterProcessReq(ltranParams.ReqTag, ltranParams.reqMem, ltranParams.rspMem)
        Return lresult
    End Function
    ''' <summary>
    ''' Uses the same report type constant as PrintZRangeReport but also sends receipt numbers
    ''' padded to six characters, so "15" becomes "000015".
    ''' </summary>
    Public Overrides Function PrintReceiptRange(ByVal StartRecNum As [String], ByVal StartZNum As [String], ByVal EndZNum As [String]) As String
        TranPrms.ReqTag = RequestTags.msgREQ_ChangeEcrMode
        TranPrms.reqMem = New MessageData
        TranPrms.rspMem = New MessageData
        TranPrms.reqMem.EcrMode = TextResources.GetEcrDeviceToOptions()
        TransportClient.MasterProcessReq(TranPrms.ReqTag, TranPrms.reqMem, TranPrms.rspMem)

        Dim ltranParams As RequestEnvelope = Nothing
        ltranParams.ReqTag = RequestTags.msgREQ_PrintReport
        ltranParams.reqMem = New MessageData
        ltranParams.rspMem = New MessageData
        ltranParams.reqMem.StartZNo = StartZNum.PadLeft(4, "0")
        ltranParams.reqMem.EndZNo = EndZNum.PadLeft(4, "0")
        ltranParams.reqMem.StartRNo = StartRecNum.PadLeft(6, "0")
        ltranParams.reqMem.EndRNo = StartRecNum.PadLeft(6, "0")


        ltranParams.reqMem.ReportType = String.Format(TextResources.GetSetElectronicJournalToOptions(), 3342338)
        Dim lresult As Integer = TransportClient.MasterProcessReq(ltranParams.ReqTag, ltranParams.reqMem, ltranParams.rspMem)
        Return lresult
    End Function
    ''' <summary>
    ''' Same two steps, sending a start and end date reformatted like PrintDateRangeReport.
    ''' </summary>
    Public Overrides Function PrintDateRangeTotal(ByVal StartDate As [String], ByVal EndDate As [String]) As String

        TranPrms.ReqTag = RequestTags.msgREQ_ChangeEcrMode
        TranPrms.reqMem = New MessageData
        TranPrms.rspMem = New MessageData
        TranPrms.reqMem.EcrMode = TextResources.GetEcrDeviceToOptions()
        TransportClient.MasterProcessReq(TranPrms.ReqTag, TranPrms.reqMem, TranPrms.rspMem)

        Dim ltranParams As RequestEnvelope = Nothing
        ltranParams.ReqTag = RequestTags.msgREQ_PrintReport
        ltranParams.reqMem = New MessageData
        ltranParams.rspMem = New MessageData

        ltranParams.reqMem.StartDate = Convert.ToDateTime(StartDate).ToString(TextResources.getOKCPrTranFormat())
        ltranParams.reqMem.EndDate = Convert.ToDateTime(EndDate).ToString(TextResources.getOKCPrTranFormat())


        ltranParams.reqMem.ReportType = String.Format(TextResources.GetSetElectronicJournalToOptions(), 4194561)
        Dim lresult As Integer = TransportClient.MasterProcessReq(ltranParams.ReqTag, ltranParams.reqMem, ltranParams.rspMem)
        Return lresult

    End Function
    ''' <summary>
    ''' Same two steps over a range of Z numbers, each padded to four characters.
    ''' </summary>
    Public Overrides Function PrintZRangeTotal(ByVal StartZNum As [String], ByVal EndZNum As [String]) As String
        TranPrms.ReqTag = RequestTags.msgREQ_ChangeEcrMode
        TranPrms.reqMem = New MessageData
        TranPrms.rspMem = New MessageData
        TranPrms.reqMem.EcrMode = TextResources.GetEcrDeviceToOptions()
        TransportClient.MasterProcessReq(TranPrms.ReqTag, TranPrms.reqMem, TranPrms.rspMem)

        Dim ltranParams As RequestEnvelope = Nothing
        ltranParams.ReqTag = RequestTags.msgREQ_PrintReport
        ltranParams.reqMem = New MessageData
        ltranParams.rspMem = New MessageData
        ltranParams.reqMem.StartZNo = StartZNum.PadLeft(4, "0")
        ltranParams.reqMem.EndZNo = EndZNum.PadLeft(4, "0")
        ltranParams.reqMem.ReportType = String.Format(TextResources.GetSetElectronicJournalToOptions(), 4194565)
        Dim lresult As Integer = TransportClient.MasterProcessReq(ltranParams.ReqTag, ltranParams.reqMem, ltranParams.rspMem)
        Return lresult
    End Function
    ''' <summary>
    ''' Same two steps with its own report type constant and no range fields.
    ''' </summary>
    Public Overrides Function PrintEndOfDay() As String
        TranPrms.ReqTag = RequestTags.msgREQ_ChangeEcrMode
        TranPrms.reqMem = New MessageData
        TranPrms.rspMem = New MessageData
        TranPrms.reqMem.EcrMode = TextResources.GetEcrDeviceToOptions()
        TransportClient.MasterProcessReq(TranPrms.ReqTag, TranPrms.reqMem, TranPrms.rspMem)

        Dim ltranParams As RequestEnvelope = Nothing
        ltranParams.ReqTag = RequestTags.msgREQ_PrintReport
        ltranParams.reqMem = New MessageData
        ltranParams.rspMem = New MessageData
        ltranParams.reqMem.ReportType = String.Format(TextResources.GetSetElectronicJournalToOptions(), 3211264)


        Dim lresult As Integer = TransportClient.MasterProcessReq(ltranParams.ReqTag, ltranParams.reqMem, ltranParams.rspMem)
        Return lresult

    End Function
    ''' <summary>
    ''' Sends the payment and then closes the document. A failed payment is returned and the document
    ''' stays open; otherwise the close result reaches the caller.
    ''' </summary>
    Public Overrides Function PayWithCard(ByVal PaymentType As [String], ByVal Param2 As [String], ByVal Param3 As [String], ByVal Amount As [String], ByVal Param5 As [String], ByVal Param6 As [String], ByVal Param7 As [String], ByVal Param8 As [String]) As String
        Dim ltranParams As RequestEnvelope = Nothing
        ltranParams.ReqTag = RequestTags.msgREQ_DoPayment
        ltranParams.reqMem = New MessageData
        ltranParams.rspMem = New MessageData

        ' Scaled by 100 after CDbl, so "10.5" is sent as 1050.
        ltranParams.reqMem.Amount = CDbl(Amount) * 100
        ltranParams.reqMem.PaymentType = PaymentType

        Dim lresult As Integer = TransportClient.MasterProcessReq(ltranParams.ReqTag, ltranParams.reqMem, ltranParams.rspMem)
        If lresult <> TextResources.GetAnswer() Then Return lresult

        Dim ltranParams2 As RequestEnvelope = Nothing
        ltranParams2.ReqTag = RequestTags.msgREQ_CloseDocument
        ltranParams2.reqMem = New MessageData
        ltranParams2.rspMem = New MessageData

        Dim lresult2 As Integer = TransportClient.MasterProcessReq(ltranParams2.ReqTag, ltranParams2.reqMem, ltranParams2.rspMem)
        Return lresult2


    End Function
    ''' <summary>
    ''' Returns only the request's code; the list itself stays in TranPrms.rspMem until the next
    ''' call that overwrites TranPrms.
    ''' </summary>
    Public Overrides Function GetBankList() As String
        TranPrms.ReqTag = RequestTags.msgREQ_GetBankList
        TranPrms.reqMem = New MessageData
        TranPrms.rspMem = New MessageData
        Dim retList As Integer = TransportClient.MasterProcessReq(TranPrms.ReqTag, TranPrms.reqMem, TranPrms.rspMem)
        Return retList
    End Function
    ''' <summary>
    ''' Same pattern as GetBankList: the code is returned and the response stays in TranPrms.rspMem.
    ''' </summary>
    Public Overrides Function GetMealAppList() As String
        TranPrms.ReqTag = RequestTags.msgREQ_GetMealAppList
        TranPrms.reqMem = New MessageData
        TranPrms.rspMem = New MessageData
        Dim retList As Integer = TransportClient.MasterProcessReq(TranPrms.ReqTag, TranPrms.reqMem, TranPrms.rspMem)
        Return retList
    End Function
    ''' <summary>
    ''' The request's result is not checked, so the parse below runs on whatever VatRates text the
    ''' response holds.
    ''' </summary>
    Public Overrides Function GetVatRates() As String
        TranPrms.ReqTag = RequestTags.msgREQ_GetVatRates
        TranPrms.reqMem = New MessageData
        TranPrms.rspMem = New MessageData
        TransportClient.MasterProcessReq(TranPrms.ReqTag, TranPrms.reqMem, TranPrms.rspMem)
        Dim vatRates As String = TranPrms.rspMem.VatRates

        ' Splits the first 32 characters into eight 4-character slices and CInt drops leading
        ' zeros, so text starting "00010008" yields 1 and 8 as the first two values, joined by
        ' getVatSeperator. Shorter text leaves empty slices, and CInt throws on an empty string.
        vatRates = CInt(Mid(vatRates, 1, 4)) & TextResources.getVatSeperator() & CInt(Mid(vatRates, 5, 4)) & TextResources.getVatSeperator() & CInt(Mid(vatRates, 9, 4)) & TextResources.getVatSeperator() & CInt(Mid(vatRates, 13, 4)) & TextResources.getVatSeperator() & CInt(Mid(vatRates, 17, 4)) & TextResources.getVatSeperator() & CInt(Mid(vatRates, 21, 4)) & TextResources.getVatSeperator() & CInt(Mid(vatRates, 25, 4)) & TextResources.getVatSeperator() & CInt(Mid(vatRates, 29, 4))
        Return vatRates
    End Function
    ''' <summary>
    ''' Reads the department list from the terminal and returns it as rows that SetDepartmentList
    ''' accepts back, while also filling PosState.deps.
    ''' </summary>
    Public Overrides Function LoadDepartments() As String
        Dim ltranParams As RequestEnvelope = Nothing
        ltranParams.ReqTag = RequestTags.msgREQ_GetVatRates
        ltranParams.reqMem = New MessageData
        ltranParams.rspMem = New MessageData
        TransportClient.MasterProcessReq(ltranParams.ReqTag, ltranParams.reqMem, ltranParams.rspMem)
        Dim vatRates As String = ltranParams.rspMem.VatRates
        Dim KdvList() As String = {Mid(vatRates, 1, 4), Mid(vatRates, 5, 4), Mid(vatRates, 9, 4), Mid(vatRates, 13, 4), Mid(vatRates, 17, 4), Mid(vatRates, 21, 4), Mid(vatRates, 25, 4), Mid(vatRates, 29, 4)}
        TranPrms.ReqTag = RequestTags.msgREQ_GetDepList
        TranPrms.reqMem = New MessageData
        TranPrms.rspMem = New MessageData


        TransportClient.MasterProcessReq(TranPrms.ReqTag, TranPrms.reqMem, TranPrms.rspMem)


        Dim departmentInfo As String = TranPrms.rspMem.DepartmentInfo

        ' Text that ends with the department separator splits into one more piece than there are
        ' records; the loop below stops at Length - 2 so that final piece is skipped.
        Dim depinfo As String() = departmentInfo.Split(New String() {TextResources.GetDepartmentSeperator()}, StringSplitOptions.None)
        Dim departmentList As String = TextResources.GetEmptyString()


        ' deps gets as many slots as there are pieces, so the last slot, matching the skipped
        ' piece, keeps its default values.
        ReDim PosState.deps(depinfo.Length - 1)
        For i As Integer = 0 To depinfo.Length - 2
            Dim departmentRecord As String = depinfo(i)

            ' Each record's fields are split by the byte separator; tmp(1) is used as the name and
            ' tmp(3) holds the rate text, so a record with fewer than four fields throws
            ' IndexOutOfRangeException.
            Dim tmp As String() = departmentRecord.Split(New String() {TextResources.getByteSeperator()}, StringSplitOptions.None)


            ' Takes characters 2 to 4 of tmp(3) and CInt drops leading zeros: "x018" gives 18.
            PosState.deps(i).kdvorani = CInt(Mid(tmp(3), 2, 3))
            Dim kdvid As String = CInt(Mid(tmp(3), 2, 3))
            ' Each department gets kdvid 1, a limit of 10000 and yemek False, whatever the
            ' terminal reported.
            PosState.deps(i).kdvid = 1
            PosState.deps(i).isim = tmp(1)
            PosState.deps(i).limit = 10000
            PosState.deps(i).yemek = False

            ' Row layout: kdvid, kdvorani, isim, limit and yemek joined by getVatSeperator, with
            ' GetUrunSeperator after every row including the last; the yemek Boolean is written as
            ' its text form.
            departmentList += PosState.deps(i).kdvid & TextResources.getVatSeperator() & PosState.deps(i).kdvorani & TextResources.getVatSeperator() & PosState.deps(i).isim & TextResources.getVatSeperator() & PosState.deps(i).limit & TextResources.getVatSeperator() & PosState.deps(i).yemek & TextResources.GetUrunSeperator()
        Next
        Return departmentList
    End Function
    Public Overrides Function SetDepartmentList(ByVal v As [String]) As String
        Dim utf8 As System.Text.UTF8Encoding = New System.Text.UTF8Encoding
        Dim r As Integer
        ' Rows as LoadDepartments returns them: kdvid, kdvorani, isim, limit and yemek, each row
        ' ended by the product separator. The piece after the last separator is not a row.
        Dim rows As String() = v.Split(New String() {TextResources.GetUrunSeperator()}, StringSplitOptions.None)
        ' Sends one SetDepList request per row through TranPrms; rows are numbered from 1 in
        ' order, so the first row becomes department 1 whatever it held before. Only fields 0, 2
        ' and 3 are sent, and after the loop TranPrms.reqMem still holds the last row's name as
        ' ItemName, which later transaction calls copy.
        For i As Integer = 0 To rows.Length - 2
            Dim tmp As String() = rows(i).Split(New String() {TextResources.getVatSeperator()}, StringSplitOptions.None)
            TranPrms.ReqTag = RequestTags.msgREQ_SetDepList
            TranPrms.reqMem = New MessageData
            TranPrms.rspMem = New MessageData
            TranPrms.reqMem.DepartmentId = i + 1
            TranPrms.reqMem.VatGroup = tmp(0)
            Dim msg As Byte() = utf8.GetBytes(tmp(2))
            TranPrms.reqMem.ItemName = PosState.byte2string(msg, msg.Length)
            ' A row with fewer than four fields throws IndexOutOfRangeException here or above.
            TranPrms.reqMem.DepLimitAmount = tmp(3)
            r = TransportClient.MasterProcessReq(TranPrms.ReqTag, TranPrms.reqMem, TranPrms.rspMem)
        Next
        ' Returns only the last row's code, so an earlier failure is hidden if the last row
        ' succeeds; with no complete row, r stays 0.
        Return r

    End Function


    ''' <summary>
    ''' Body of the heartbeat thread; it returns, ending the thread, as soon as the link is down or
    ''' cancellation is requested.
    ''' </summary>
    Public Sub RunHeartbeatLoop(ByVal cancelToken As CancellationToken)
        While Not (cancelToken.IsCancellationRequested)
            Dim totalTick = 0
            Do
                If (Not TransportClient.IsConnected() Or cancelToken.IsCancellationRequested) Then
                    Return
                End If
                System.Threading.Thread.Sleep(1000)
                ' totalTick runs from 1 to 60, so about 60 seconds pass between heartbeats while
                ' connection and cancellation are checked once a second.
                totalTick += 1
            Loop While totalTick <= 59
            ' The connection is checked again inside the lock, because the link may have dropped
            ' during the wait.
            SyncLock lockObj
                If TransportClient.IsConnected() Then
                    ' The heartbeat carries no request or response data, and its result is not
                    ' examined.
                    TransportClient.MasterProcessReq(RequestTags.msgREQ_HeartBeat, Nothing, Nothing)
                End If
            End SyncLock
        End While
    End Sub
    Public Overrides Function QueryDefault(ByVal value1 As [String], ByVal value2 As [String], ByVal value3 As [String], ByVal value4 As [String]) As String
        Return GetEmptyObject()
    End Function
    Public Overrides Function QueryDefault2(ByVal value1 As [String], ByVal value2 As [String]) As String
        Return GetEmptyObject()
    End Function
    Public Overrides Function QueryDefault2() As String
        Return GetEmptyObject()
    End Function
    Public Overrides Function QueryDefault2(ByVal value1 As [String]) As String
        Return GetEmptyObject()
    End Function
    Public Overrides Function QueryDefault3(ByVal value1 As [String]) As String
        Return GetEmptyObject()
    End Function
    Public Overrides Function QueryDefault(ByVal value1 As [String], ByVal value2 As [String], ByVal value3 As [String], ByVal value4 As [String], ByVal value5 As [String]) As String
        Return GetEmptyObject()
    End Function
    Public Overrides Function QueryDefault(ByVal value1 As [String], ByVal value2 As [String], ByVal value3 As [String], ByVal value4 As [String], ByVal value5 As [String], ByVal value6 As [String], ByVal value7 As [String]) As String
        Return GetEmptyObject()
    End Function
    Public Overrides Function QueryDefault2(ByVal value1 As [String], ByVal value2 As [String], ByVal value3 As [String], ByVal value4 As [String], ByVal value5 As [String]) As String
        Return GetEmptyObject()
    End Function
    Public Overrides Function QueryDefault(ByVal value1 As [String], ByVal value2 As [String], ByVal value3 As [String], ByVal value4 As [String], ByVal value5 As [String], ByVal value6 As [String]) As String
        Return GetEmptyObject()
    End Function
    Public Overrides Function QueryDefault3(ByVal value1 As [String], ByVal value2 As [String], ByVal value3 As [String], ByVal value4 As [String], ByVal value5 As [String]) As String
        Return GetEmptyObject()
    End Function
    Public Overrides Function QueryDefault4(ByVal value1 As [String], ByVal value2 As [String], ByVal value3 As [String], ByVal value4 As [String], ByVal value5 As [String]) As String
        Return GetEmptyObject()
    End Function
    Public Overrides Function QueryDefault5(ByVal value1 As [String], ByVal value2 As [String], ByVal value3 As [String], ByVal value4 As [String], ByVal value5 As [String]) As String
        Return GetEmptyObject()
    End Function
    Public Overrides Function QueryDefault6(ByVal value1 As [String], ByVal value2 As [String], ByVal value3 As [String], ByVal value4 As [String], ByVal value5 As [String]) As String
        Return GetEmptyObject()
    End Function
    Public Overrides Function QueryDefault7(ByVal value1 As [String], ByVal value2 As [String], ByVal value3 As [String], ByVal value4 As [String], ByVal value5 As [String]) As String
        Return GetEmptyObject()
    End Function
    Public Overrides Function QueryDefault8(ByVal value1 As [String], ByVal value2 As [String], ByVal value3 As [String], ByVal value4 As [String], ByVal value5 As [String]) As String
        Return GetEmptyObject()
    End Function
    Public Overrides Function QueryDefault9(ByVal value1 As [String], ByVal value2 As [String], ByVal value3 As [String], ByVal value4 As [String], ByVal value5 As [String]) As String
        Return GetEmptyObject()
    End Function
    Public Overrides Function QueryDefault10(ByVal value1 As [String], ByVal value2 As [String], ByVal value3 As [String], ByVal value4 As [String], ByVal value5 As [String]) As String
        Return GetEmptyObject()
    End Function
    Public Overrides Function QueryDefault4(ByVal value1 As [String]) As String
        Return GetEmptyObject()
    End Function
    Public Overrides Function QueryDefault(ByVal value1 As [String]) As String
        Return GetEmptyObject()
    End Function
    Public Overrides Function QueryDefault4() As String
        Return GetEmptyObject()
    End Function
    Public Overrides Function QueryDefault5(ByVal value1 As [String]) As String
        Return GetEmptyObject()
    End Function
    Public Overrides Function QueryDefault5() As String
        Return GetEmptyObject()
    End Function
    Public Overrides Function QueryDefault(ByVal value1 As [String], ByVal value2 As [String], ByVal value3 As [String], ByVal value4 As [String], ByVal value5 As [String], ByVal value6 As [String], ByVal value7 As [String], ByVal value8 As [String], ByVal value9 As [String], ByVal value10 As [String]) As String
        Return GetEmptyObject()
    End Function
    Public Overrides Function QueryDefault(ByVal value1 As [String], ByVal value2 As [String], ByVal value3 As [String]) As String
        Return GetEmptyObject()
    End Function
    Public Overrides Function QueryDefault7() As String
        Return GetEmptyObject()
    End Function
    Public Overrides Function QueryDefault3() As String
        Return GetEmptyObject()
    End Function
    ''' <summary>
    ''' Returns Nothing; the String overrides that return it pass Nothing on to their callers.
    ''' </summary>
    Public Function GetEmptyObject() As Object
        Return Nothing
    End Function


End Class
