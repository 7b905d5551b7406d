' Implements the EcrBase operations for a connected register terminal. Nearly every method builds
' a RequestEnvelope with a MessageTags tag, fills request fields, passes the tag, request and
' response to EcrNative.ck, and stores the outcome in the shared EcrState.sonuc, which it then
' returns. Z and receipt numbers from responses are cached in EcrState.zno and EcrState.fisno for
' GetZNo and GetReceiptNo. ConnectTerminal must run first: it opens the port, does the echo or
' pairing exchange and starts HeartbeatLoop on g_Thread. Sale lines go straight out as one-item
' batches or are queued in urunlistesi until SubmitBasket, and TranPrms carries request state that
' later calls reuse.
Imports System.Text
Imports System.Threading

Partial Public Class EcrTerminal
    Inherits EcrBase

    Public g_nDocumentStatus As Integer = 1
    Public g_nIsGetMealApp As Integer = 0
    ''' <summary>
    ''' Background thread that ConnectTerminal starts to run HeartbeatLoop after a successful echo
    ''' or pairing; it is replaced on each successful connect.
    ''' </summary>
    Public g_Thread As Thread = Nothing
    ''' <summary>
    ''' Monitor that HeartbeatLoop holds while it sends a heartbeat.
    ''' </summary>
    Public lockObj As Object = New Object()
    Public g_tempThread As Thread = Nothing
    Public lockTempObj As Object = New Object()
    Public g_nCmdProcessing As Integer = 0
    ''' <summary>
    ''' Shared envelope reused by connection, batch, mode-change, bank, meal and department calls;
    ''' several DoTran methods copy TranId and ItemName from its request, so they depend on
    ''' whichever call last filled it.
    ''' </summary>
    Public TranPrms As RequestEnvelope = Nothing

    ''' <summary>
    ''' Starts a 10000 ms System.Timers.Timer whose Elapsed event runs OnTimedEvent on a timer
    ''' thread every ten seconds for the life of the object.
    ''' </summary>
    Public Sub New()
        Dim timer As New System.Timers.Timer(10000)
        AddHandler timer.Elapsed, AddressOf OnTimedEvent
        timer.Start()
    End Sub

    ''' <summary>
    ''' Runs its body on a thread-pool task each time the timer fires; the work only happens when
    ''' EcrNative.cn() returns True.
    ''' </summary>
    Private Async Sub OnTimedEvent(src As String, e As EventArgs)
        Await Task.Run(
            Sub()
                If EcrNative.cn() Then
                    Dim mesg As New RequestEnvelope
                    mesg.ReqTag = MessageTags.msgREQ_Ping
                    mesg.reqMem = Nothing
                    mesg.rspMem = Nothing
                End If
            End Sub)
    End Sub

    ''' <summary>
    ''' Prints caller text; the text is UTF-8 encoded and passed through EcrState.kb, then placed
    ''' after afm() and a length field built from afn().
    ''' </summary>
    Public Overrides Function PrintFreeText(ByVal veri As String) As String
        Dim env As New RequestEnvelope
        env.ReqTag = MessageTags.msgREQ_FreePrint
        env.reqMem = Nothing
        env.rspMem = Nothing
        Dim utf8 As Encoding = New UTF8Encoding()
        Dim bytes As Byte() = utf8.GetBytes(veri)
        ' The length inserted is veri.Length, the count of UTF-16 characters, not the byte count;
        ' for example "ğ" gives Length 1 but encodes to 2 UTF-8 bytes.
        env.reqMem.FreeText = EcrTexts.afm() + String.Format(EcrTexts.afn(), veri.Length) + EcrState.kb(bytes, bytes.Length)
        EcrState.sonuc = EcrNative.ck(env.ReqTag, env.reqMem, env.rspMem)

        Return EcrState.sonuc
    End Function

    ''' <summary>
    ''' Same as PrintFreeText but for the fixed text afo(), with afp() as its only prefix and no
    ''' length field.
    ''' </summary>
    Public Overrides Function PrintFixedFreeText() As String
        Dim veri As String = EcrTexts.afo()
        Dim env As New RequestEnvelope
        env.ReqTag = MessageTags.msgREQ_FreePrint
        env.reqMem = Nothing
        env.rspMem = Nothing
        Dim utf8 As Encoding = New UTF8Encoding()
        Dim bytes As Byte() = utf8.GetBytes(veri)
        ' Unlike PrintFreeText, no length field is placed between the prefix and the encoded
        ' bytes.
        env.reqMem.FreeText = EcrTexts.afp() + EcrState.kb(bytes, bytes.Length)
        EcrState.sonuc = EcrNative.ck(env.ReqTag, env.reqMem, env.rspMem)

        Return EcrState.sonuc
    End Function

    ''' <summary>
    ''' Reads the exchange-rate block from the terminal and returns it as eight integers joined by
    ''' zy().
    ''' </summary>
    Public Overrides Function GetExchangeRates(ByVal doviz As String) As String
        Dim env As New RequestEnvelope
        env.ReqTag = MessageTags.msgREQ_GetExchange
        env.reqMem = Nothing
        env.rspMem = Nothing
        EcrState.sonuc = EcrNative.ck(env.ReqTag, env.reqMem, env.rspMem)

        EcrState.sonuc = env.rspMem.ExcRate
        ' ExcRate is cut into eight 4-character fields at positions 1, 5, …, 29, and CInt strips
        ' leading zeros, so "0018" becomes 18. A response shorter than 32 characters leaves an
        ' empty piece, which CInt rejects with an exception.
        EcrState.sonuc = CInt(Mid(EcrState.sonuc, 1, 4)) & EcrTexts.zy() & CInt(Mid(EcrState.sonuc, 5, 4)) & EcrTexts.zy() & CInt(Mid(EcrState.sonuc, 9, 4)) & EcrTexts.zy() & CInt(Mid(EcrState.sonuc, 13, 4)) & EcrTexts.zy() & CInt(Mid(EcrState.sonuc, 17, 4)) & EcrTexts.zy() & CInt(Mid(EcrState.sonuc, 21, 4)) & EcrTexts.zy() & CInt(Mid(EcrState.sonuc, 25, 4)) & EcrTexts.zy() & CInt(Mid(EcrState.sonuc, 29, 4))

        Return EcrState.sonuc
    End Function

    ''' <summary>
    ''' Opens a document whose IsLaterOn is afq(), with the other flags set to afr(); no
    ''' DocumentType is set, unlike the other open variants.
    ''' </summary>
    Public Overrides Function OpenDocument() As String
        Dim env As New RequestEnvelope
        env.ReqTag = MessageTags.msgREQ_OpenDocument
        env.reqMem = Nothing
        env.rspMem = Nothing
        env.reqMem.IsLaterOn = EcrTexts.afq()
        env.reqMem.DispatchNote = EcrTexts.afr()
        env.reqMem.IsTakeComm = EcrTexts.afr()
        env.reqMem.ProcessType = EcrTexts.afr()

        EcrState.sonuc = EcrNative.ck(env.ReqTag, env.reqMem, env.rspMem)

        ' CInt throws if ZNum or ReceiptNum is not numeric, so zno and fisno are only updated when
        ' both parse.
        EcrState.zno = CInt(env.rspMem.ZNum)

        EcrState.fisno = CInt(env.rspMem.ReceiptNum)

        Return EcrState.sonuc
    End Function

    ''' <summary>
    ''' Opens a document of type afr(), attaching the caller's serial number and tax id and a
    ''' zero-padded order number.
    ''' </summary>
    Public Overrides Function OpenSaleDocument(ByVal vkn As String, ByVal seri As String, ByVal fisNo As String, ByVal tutar As String, ByVal belgetipi As String) As String
        Dim env As New RequestEnvelope
        env.ReqTag = MessageTags.msgREQ_OpenDocument
        env.reqMem = Nothing
        env.rspMem = Nothing

        env.reqMem.IsLaterOn = EcrTexts.afr()
        env.reqMem.DispatchNote = EcrTexts.afr()
        env.reqMem.IsTakeComm = EcrTexts.afr()
        env.reqMem.DocumentType = EcrTexts.afr()
        ' PadLeft only lengthens: "123" becomes "0000123", while an 8-digit value passes through
        ' unchanged.
        env.reqMem.OrderNo = fisNo.PadLeft(7, "0"c)
        env.reqMem.BillSerialNo = seri
        env.reqMem.Vkn = vkn

        EcrState.sonuc = EcrNative.ck(env.ReqTag, env.reqMem, env.rspMem)

        EcrState.zno = CInt(env.rspMem.ZNum)

        EcrState.fisno = CInt(env.rspMem.ReceiptNum)

        Return EcrState.sonuc
    End Function

    ''' <summary>
    ''' Opens a document whose only difference from the other open variants is DocumentType afs().
    ''' </summary>
    Public Overrides Function OpenDocumentAlt() As String
        Dim env As New RequestEnvelope
        env.ReqTag = MessageTags.msgREQ_OpenDocument
        env.reqMem = Nothing
        env.rspMem = Nothing
        env.reqMem.IsLaterOn = EcrTexts.afr()
        env.reqMem.DispatchNote = EcrTexts.afr()
        env.reqMem.IsTakeComm = EcrTexts.afr()
        env.reqMem.DocumentType = EcrTexts.afs()

        EcrState.sonuc = EcrNative.ck(env.ReqTag, env.reqMem, env.rspMem)

        EcrState.zno = CInt(env.rspMem.ZNum)

        EcrState.fisno = CInt(env.rspMem.ReceiptNum)

        Return EcrState.sonuc
    End Function

    ''' <summary>
    ''' Opens a document of type aft() carrying the tax id; the serial and number arguments are not
    ''' placed in the request.
    ''' </summary>
    Public Overrides Function OpenPurchaseDocument(ByVal vkn As String, ByVal seri As String, ByVal fisNo As String, ByVal tutar As String, ByVal belgetipi As String) As String
        Dim env As New RequestEnvelope
        env.ReqTag = MessageTags.msgREQ_OpenDocument
        env.reqMem = Nothing
        env.rspMem = Nothing
        env.reqMem.IsLaterOn = EcrTexts.afr()
        env.reqMem.DispatchNote = EcrTexts.afr()
        env.reqMem.IsTakeComm = EcrTexts.afr()
        env.reqMem.DocumentType = EcrTexts.aft()

        env.reqMem.Vkn = vkn

        EcrState.sonuc = EcrNative.ck(env.ReqTag, env.reqMem, env.rspMem)

        EcrState.zno = CInt(env.rspMem.ZNum)

        EcrState.fisno = CInt(env.rspMem.ReceiptNum)

        Return EcrState.sonuc
    End Function

    ''' <summary>
    ''' Opens a document of type afu() carrying the tax id, otherwise the same as
    ''' OpenPurchaseDocument.
    ''' </summary>
    Public Overrides Function OpenRefundDocument(ByVal vkn As String, ByVal seri As String, ByVal fisNo As String, ByVal tutar As String, ByVal belgetipi As String) As String
        Dim env As New RequestEnvelope
        env.ReqTag = MessageTags.msgREQ_OpenDocument
        env.reqMem = Nothing
        env.rspMem = Nothing
        env.reqMem.IsLaterOn = EcrTexts.afr()
        env.reqMem.DispatchNote = EcrTexts.afr()
        env.reqMem.IsTakeComm = EcrTexts.afr()
        env.reqMem.DocumentType = EcrTexts.afu()

        env.reqMem.Vkn = vkn

        EcrState.sonuc = EcrNative.ck(env.ReqTag, env.reqMem, env.rspMem)

        EcrState.zno = CInt(env.rspMem.ZNum)

        EcrState.fisno = CInt(env.rspMem.ReceiptNum)

        Return EcrState.sonuc
    End Function

    ''' <summary>
    ''' Opens a document of type afv() with an amount, a UTF-8 title passed through EcrState.kb, and
    ''' the tax id.
    ''' </summary>
    Public Overrides Function OpenPaymentDocument(ByVal baslik As String, ByVal vkn As String, ByVal tutar As String) As String
        Dim env As New RequestEnvelope
        env.ReqTag = MessageTags.msgREQ_OpenDocument
        env.reqMem = Nothing
        env.rspMem = Nothing
        env.reqMem.IsLaterOn = EcrTexts.afr()
        env.reqMem.DispatchNote = EcrTexts.afr()
        env.reqMem.IsTakeComm = EcrTexts.afr()
        env.reqMem.DocumentType = EcrTexts.afv()
        ' Amounts travel in hundredths: "12.5" becomes 1250. CDbl parses with the current
        ' culture's decimal separator.
        env.reqMem.Amount = CStr(CDbl(tutar) * 100)
        Dim utf8 As Encoding = New UTF8Encoding()
        Dim bytes As Byte() = utf8.GetBytes(baslik)
        env.reqMem.Title = EcrState.kb(bytes, bytes.Length)
        env.reqMem.Vkn = vkn

        EcrState.sonuc = EcrNative.ck(env.ReqTag, env.reqMem, env.rspMem)

        EcrState.zno = CInt(env.rspMem.ZNum)

        EcrState.fisno = CInt(env.rspMem.ReceiptNum)
        Return EcrState.sonuc
    End Function

    ''' <summary>
    ''' Opens a document of type afw() with amount, owner name, merchant number, padded order
    ''' number, a commission rate and a due date.
    ''' </summary>
    Public Overrides Function OpenDocumentWithCommission(ByVal vkn As String, ByVal fisNo As String, ByVal vade As String, ByVal tutar As String, ByVal musteriadi As String, ByVal komisyonorani As String) As String
        Dim env As New RequestEnvelope
        env.ReqTag = MessageTags.msgREQ_OpenDocument
        env.reqMem = Nothing
        env.rspMem = Nothing
        env.reqMem.IsLaterOn = EcrTexts.afr()
        env.reqMem.DispatchNote = EcrTexts.afr()
        env.reqMem.IsTakeComm = EcrTexts.afr()
        env.reqMem.DocumentType = EcrTexts.afw()
        env.reqMem.Amount = CStr(CDbl(tutar) * 100)
        env.reqMem.OwnerName = musteriadi
        env.reqMem.MerchantNo = vkn
        env.reqMem.OrderNo = fisNo.PadLeft(7, "0"c)
        ' The rate is scaled by 100 like amounts, so "1.75" is sent as 175. The date is parsed by
        ' Convert.ToDateTime and reformatted with afx(), and the time field is the fixed afy().
        env.reqMem.Commision = CStr(CDbl(komisyonorani) * 100)
        ' tarih
        env.reqMem.TranDate = Convert.ToDateTime(vade).ToString(EcrTexts.afx())
        ' saat
        env.reqMem.TranTime = EcrTexts.afy()

        EcrState.sonuc = EcrNative.ck(env.ReqTag, env.reqMem, env.rspMem)

        EcrState.zno = CInt(env.rspMem.ZNum)

        EcrState.fisno = CInt(env.rspMem.ReceiptNum)

        Return EcrState.sonuc
    End Function

    ''' <summary>
    ''' Calls the parameterless EcrNative.ck and ignores its result; the Integer 0 is returned as
    ''' the string "0".
    ''' </summary>
    Public Overrides Function ResetEcr(ByVal cihazindex As String) As String
        EcrNative.ck()
        Return 0
    End Function

    ''' <summary>
    ''' Connects to the terminal, then checks the link with an echo and, if needed, a pairing
    ''' request, starting the heartbeat thread on success. A non-zero connect code is returned
    ''' prefixed with afz().
    ''' </summary>
    Public Overrides Function ConnectTerminal(ByVal vkn As String, ByVal seri As String, ByVal fisNo As String, ByVal tutar As String, ByVal tutar2 As String) As String

        Dim kod As Integer
        ' A vkn equal to kt() is normalised to zb(), so both values select the serial-port branch
        ' below.
        If vkn = EcrTexts.kt() Then
            vkn = EcrTexts.zb()
        End If

        kod = -1

        Dim myComSettings As New PortConfig
        Dim serverAddr As String = EcrTexts.kt()

        ' On the serial path the server address is kt(); otherwise seri is used both as the serial
        ' port name and as the TCP server address.
        If vkn = EcrTexts.zb() Then
            serverAddr = EcrTexts.kt()
        Else
            serverAddr = seri
        End If

        myComSettings.strSerialPort = seri
        myComSettings.strServerAddr = serverAddr
        ' The TCP port is fixed at 41200 on both paths; the serial branch ignores it only if
        ' EcrNative.ck does.
        myComSettings.iServerPort = 41200

        If vkn = EcrTexts.zb() Then
            kod = EcrNative.ck(PortType.RS232, myComSettings)
        Else
            kod = EcrNative.ck(PortType.TCPIP, myComSettings)
        End If

        ' Any non-zero connect code stops here, so no echo is sent and no heartbeat thread starts.
        If kod <> 0 Then
            Return EcrTexts.afz() & kod.ToString
        End If

        ' The echo uses the shared TranPrms, which later DoTran calls read TranId and ItemName
        ' from.
        TranPrms.ReqTag = MessageTags.msgREQ_GMP3Echo
        TranPrms.reqMem = Nothing
        TranPrms.rspMem = Nothing
        EcrState.sonuc = EcrNative.ck(TranPrms.ReqTag, TranPrms.reqMem, TranPrms.rspMem)
        ' An echo result of mr() starts the heartbeat, mq() triggers pairing, and any other result
        ' falls through to return "0" without a heartbeat.
        If EcrState.sonuc = EcrTexts.mr() Then
            g_cancleToken = New CancellationTokenSource()
            Dim token As CancellationToken = g_cancleToken.Token
            token.Register(Sub() Console.WriteLine(EcrTexts.ahr()))
            ' The lambda reads g_cancleToken when the thread starts, so the token belongs to the
            ' source created just above. IsBackground keeps the loop from holding the process
            ' open.
            g_Thread = New Thread(Sub() HeartbeatLoop(g_cancleToken.Token))
            g_Thread.IsBackground = True
            g_Thread.Name = EcrTexts.aga()
            g_Thread.Start()
        ElseIf EcrState.sonuc = EcrTexts.mq() Then
            Dim env As New RequestEnvelope
            env.ReqTag = MessageTags.msgREQ_GMP3Pair
            env.reqMem = Nothing
            env.rspMem = Nothing
            EcrState.sonuc = EcrNative.ck(env.ReqTag, env.reqMem, env.rspMem)

            ' After pairing, a result of mr() starts the heartbeat and returns "0". Any other
            ' result is returned and starts no heartbeat.
            If EcrState.sonuc = EcrTexts.mr() Then
                g_cancleToken = New CancellationTokenSource()
                Dim token As CancellationToken = g_cancleToken.Token
                token.Register(Sub() Console.WriteLine(EcrTexts.ahr()))
                g_Thread = New Thread(Sub() HeartbeatLoop(g_cancleToken.Token))
                g_Thread.IsBackground = True
                g_Thread.Name = EcrTexts.aga()
                g_Thread.Start()
                Return 0
            End If
            Return EcrState.sonuc
        End If

        ' Reached after a successful echo, or after an echo result that matched neither mr() nor
        ' mq().
        Return 0
    End Function

    ''' <summary>
    ''' Returns the Z number cached by the last document, DoTran or batch call that parsed a
    ''' response; nothing is sent to the terminal.
    ''' </summary>
    Public Overrides Function GetZNo() As String
        Return EcrState.zno.ToString
    End Function

    Public Overrides Function GetReceiptNo() As String
        Return EcrState.fisno.ToString
    End Function

    ''' <summary>
    ''' Asks the terminal about a receipt, taking the Z number from vkn and the receipt number from
    ''' seri.
    ''' </summary>
    Public Overrides Function QueryReceipt(ByVal vkn As String, ByVal seri As String, ByVal fisNo As String) As String
        Dim env As New RequestEnvelope
        env.ReqTag = MessageTags.msgREQ_ReceiptInq
        env.reqMem = Nothing
        env.rspMem = Nothing
        ' Padding gives "12" → "0012" and "345" → "000345"; longer values are sent unchanged.
        env.reqMem.ZNum = vkn.PadLeft(4, "0"c)
        env.reqMem.ReceiptNum = seri.PadLeft(6, "0"c)
        EcrState.sonuc = EcrNative.ck(env.ReqTag, env.reqMem, env.rspMem)

        Return EcrState.sonuc
    End Function

    ''' <summary>
    ''' Sends a DoTran request of process type agb() and returns the response's subtotal text after
    ''' stripping formatting.
    ''' </summary>
    Public Overrides Function GetSubTotal() As String
        Dim env As New RequestEnvelope
        env.ReqTag = MessageTags.msgREQ_DoTran
        env.reqMem = Nothing
        env.rspMem = Nothing
        env.reqMem.ProcessType = EcrTexts.agb()
        env.reqMem.TranId = EcrTexts.mr()
        ' ItemName comes from TranPrms, so this depends on the last call that filled
        ' TranPrms.reqMem.
        env.reqMem.ItemName = TranPrms.reqMem.ItemName
        EcrState.sonuc = EcrNative.ck(env.ReqTag, env.reqMem, env.rspMem)

        EcrState.zno = CInt(env.rspMem.ZNum)

        EcrState.fisno = CInt(env.rspMem.ReceiptNum)
        ' Every occurrence of agc() and of yh() is replaced with kt() before the subtotal is
        ' returned.
        Return Replace(Replace(env.rspMem.SubTotalAmonut, EcrTexts.agc(), EcrTexts.kt()), EcrTexts.yh(), EcrTexts.kt())
    End Function

    ''' <summary>
    ''' Sends a DoTran request of process type agd() and closes the document when the result is
    ''' mq().
    ''' </summary>
    Public Overrides Function CompleteTransaction() As String
        Dim env As New RequestEnvelope
        env.ReqTag = MessageTags.msgREQ_DoTran
        env.reqMem = Nothing
        env.rspMem = Nothing
        env.reqMem.ProcessType = EcrTexts.agd()
        env.reqMem.TranId = EcrTexts.mr()
        env.reqMem.ItemName = TranPrms.reqMem.ItemName
        EcrState.sonuc = EcrNative.ck(env.ReqTag, env.reqMem, env.rspMem)

        EcrState.zno = CInt(env.rspMem.ZNum)

        EcrState.fisno = CInt(env.rspMem.ReceiptNum)
        ' CloseDocument overwrites EcrState.sonuc, so after a successful close the returned value
        ' is the close result, not the DoTran result.
        If EcrState.sonuc = EcrTexts.mq() Then
            CloseDocument()
        End If
        Return EcrState.sonuc
    End Function

    ''' <summary>
    ''' Sends a close-document request with no request fields and returns its result.
    ''' </summary>
    Public Overrides Function CloseDocument() As String
        Dim env As New RequestEnvelope
        env.ReqTag = MessageTags.msgREQ_CloseDocument
        env.reqMem = Nothing
        env.rspMem = Nothing
        EcrState.sonuc = EcrNative.ck(env.ReqTag, env.reqMem, env.rspMem)
        Return EcrState.sonuc
    End Function

    ''' <summary>
    ''' Sends one sale line, either by queueing it for SubmitBasket or by sending it at once as a
    ''' single-item batch.
    ''' </summary>
    Public Overrides Function SubmitSale(ByVal urunadi As String, ByVal barkod As String, ByVal miktar As String, ByVal deptid As String, ByVal satirfiyati As String, ByVal kdv As String, ByVal indirim As String, ByVal tutar As String, ByVal ek As String) As String
        ' When EcrState.sepetsatis is True the line is only stored locally and "0" is returned;
        ' nothing reaches the terminal until SubmitBasket.
        If EcrState.sepetsatis Then
            Return QueueBasketItem(urunadi, barkod, miktar, deptid, satirfiyati, kdv, indirim, tutar, ek)
        Else
            TranPrms.ReqTag = MessageTags.msgREQ_BatchTran
            TranPrms.reqMem = Nothing
            TranPrms.rspMem = Nothing

            Dim batchData As String = EcrTexts.kt()
            ' kk is fixed at 1, so this path always sends a batch of exactly one item and always
            ' appends the two trailing agf() separators below.
            Dim kk As Integer = 1

            batchData &= EcrTexts.age()
            batchData &= EcrTexts.mr()
            batchData &= EcrTexts.agf()
            batchData &= EcrTexts.agg()
            batchData &= EcrTexts.agh()
            batchData &= EcrTexts.agf()
            batchData &= EcrTexts.agi()
            batchData &= deptid.PadLeft(2, "0"c)
            batchData &= EcrTexts.agf()
            batchData &= EcrTexts.agj()
            batchData &= EcrTexts.kt()
            batchData &= EcrTexts.agf()
            batchData &= EcrTexts.agk()
            batchData &= EcrTexts.kt()
            batchData &= EcrTexts.agf()
            batchData &= EcrTexts.agl()
            batchData &= EcrTexts.afq()
            batchData &= EcrTexts.agf()
            batchData &= EcrTexts.agm()
            ' Quantity is sent in thousandths padded to 8 digits: "2" → 2000 → "00002000", and
            ' "1.5" → "00001500".
            batchData &= Convert.ToString(Convert.ToDouble(miktar) * 1000).PadLeft(8, "0"c)
            batchData &= EcrTexts.agf()
            batchData &= EcrTexts.agn()
            ' Unit price is sent in hundredths padded to 10 digits: "4.75" → 475 → "0000000475".
            batchData &= Convert.ToString(Convert.ToDouble(satirfiyati) * 100).PadLeft(10, "0"c)
            batchData &= EcrTexts.agf()
            batchData &= EcrTexts.ago()
            batchData &= EcrTexts.kt()
            batchData &= EcrTexts.agf()
            batchData &= EcrTexts.agp()
            batchData &= EcrTexts.kt()
            batchData &= EcrTexts.agf()
            batchData &= EcrTexts.agq()
            Dim utf8 As Encoding = New UTF8Encoding()
            Dim bytes As Byte() = utf8.GetBytes(urunadi)
            batchData &= EcrState.kb(bytes, bytes.Length)
            batchData &= EcrTexts.agf()
            batchData &= EcrTexts.agr()
            batchData &= EcrTexts.kt()
            batchData &= EcrTexts.agf()
            batchData &= EcrTexts.ags()
            batchData &= EcrTexts.kt()
            batchData &= EcrTexts.agf()
            batchData &= EcrTexts.agt()
            batchData &= EcrTexts.agf()
            batchData &= EcrTexts.agu()

            ' kk is never 0 here, so the double agf() end marker is always written.
            If kk > 0 Then
                batchData &= EcrTexts.agf()
                batchData &= EcrTexts.agf()
            End If
            TranPrms.reqMem.BatchItemsCount = kk.ToString
            TranPrms.reqMem.BatchItemsDetail = batchData

            EcrState.sonuc = EcrNative.ck(TranPrms.ReqTag, TranPrms.reqMem, TranPrms.rspMem)

            EcrState.zno = CInt(TranPrms.rspMem.ZNum)

            EcrState.fisno = CInt(TranPrms.rspMem.ReceiptNum)

            Return EcrState.sonuc
        End If
    End Function

    ''' <summary>
    ''' Appends one row to urunlistesi at index urunlistesisatir and advances the counter; barcode,
    ''' name, price, quantity and department are stored as given.
    ''' </summary>
    Public Function QueueBasketItem(ByVal urunadi As String, ByVal barkod As String, ByVal miktar As String, ByVal deptid As String, ByVal satirfiyati As String, ByVal kdv As String, ByVal indirim As String, ByVal tutar As String, ByVal ek As String) As String
        ' ReDim Preserve resizes the array to exactly urunlistesisatir + 1 slots and keeps earlier
        ' rows, so each call grows it by one.
        ReDim Preserve urunlistesi(urunlistesisatir)
        urunlistesi(urunlistesisatir).SatirNo = urunlistesisatir
        urunlistesi(urunlistesisatir).Barkod = barkod
        urunlistesi(urunlistesisatir).UrunAdi = urunadi
        urunlistesi(urunlistesisatir).Fiyat = satirfiyati
        urunlistesi(urunlistesisatir).Miktar = miktar
        urunlistesi(urunlistesisatir).DepartmanId = deptid
        ' The counter is both the next free index and the number of queued rows that SubmitBasket
        ' reads.
        urunlistesisatir += 1
        Return 0
    End Function

    ''' <summary>
    ''' Sends the queued urunlistesi rows as one batch, using the same per-item layout as
    ''' SubmitSale, and clears the queue only when the result is mq().
    ''' </summary>
    Public Overrides Function SubmitBasket() As String
        TranPrms.ReqTag = MessageTags.msgREQ_BatchTran
        TranPrms.reqMem = Nothing
        TranPrms.rspMem = Nothing
        Dim batchData As String = EcrTexts.kt()
        Dim adet As Integer
        ' At most 100 rows go into one batch: with 150 queued, adet is 100 and rows 0 to 99 are
        ' sent.
        adet = If(urunlistesisatir > 100, 100, urunlistesisatir)
        ' The loop walks the adet counted rows.
        Dim KK As Integer = adet - 1
        ' With adet = 0 the loop runs from 0 to -1 and does nothing, leaving batchData as kt() and
        ' the count as "0".
        For i As Integer = 0 To KK
            batchData &= EcrTexts.age()
            batchData &= EcrTexts.mr()
            batchData &= EcrTexts.agf()
            batchData &= EcrTexts.agg()
            batchData &= EcrTexts.agh()
            batchData &= EcrTexts.agf()
            batchData &= EcrTexts.agi()
            batchData &= urunlistesi(i).DepartmanId.PadLeft(2, "0"c)
            batchData &= EcrTexts.agf()
            batchData &= EcrTexts.agj()
            batchData &= EcrTexts.kt()
            batchData &= EcrTexts.agf()
            batchData &= EcrTexts.agk()
            batchData &= EcrTexts.kt()
            batchData &= EcrTexts.agf()
            batchData &= EcrTexts.agl()
            batchData &= EcrTexts.afq()
            batchData &= EcrTexts.agf()
            batchData &= EcrTexts.agm()
            batchData &= Convert.ToString(Convert.ToDouble(urunlistesi(i).Miktar) * 1000).PadLeft(8, "0"c)
            batchData &= EcrTexts.agf()
            batchData &= EcrTexts.agn()
            batchData &= Convert.ToString(Convert.ToDouble(urunlistesi(i).Fiyat) * 100).PadLeft(10, "0"c)
            batchData &= EcrTexts.agf()
            batchData &= EcrTexts.ago()
            batchData &= EcrTexts.kt()
            batchData &= EcrTexts.agf()
            batchData &= EcrTexts.agp()
            batchData &= EcrTexts.kt()
            batchData &= EcrTexts.agf()
            batchData &= EcrTexts.agq()
            Dim utf8 As Encoding = New UTF8Encoding()
            Dim bytes As Byte() = utf8.GetBytes(urunlistesi(i).UrunAdi)
            batchData &= EcrState.kb(bytes, bytes.Length)
            batchData &= EcrTexts.agf()
            batchData &= EcrTexts.agr()
            batchData &= EcrTexts.kt()
            batchData &= EcrTexts.agf()
            batchData &= EcrTexts.ags()
            batchData &= EcrTexts.kt()
            batchData &= EcrTexts.agf()
            batchData &= EcrTexts.agt()
            batchData &= EcrTexts.agf()
            batchData &= EcrTexts.agu()
        Next

        ' The double agf() end marker is only added when at least one item was written.
        If adet > 0 Then
            batchData &= EcrTexts.agf()
            batchData &= EcrTexts.agf()
        End If
        TranPrms.reqMem.BatchItemsCount = adet.ToString
        TranPrms.reqMem.BatchItemsDetail = batchData

        EcrState.sonuc = EcrNative.ck(TranPrms.ReqTag, TranPrms.reqMem, TranPrms.rspMem)
        ' Resetting the counter makes the next QueueBasketItem shrink the array to one slot and
        ' start again at row 0; on any other result the queue is kept, so a retry resends the same
        ' rows.
        If EcrState.sonuc = EcrTexts.mq() Then
            urunlistesisatir = 0
        End If
        Return EcrState.sonuc
    End Function

    ''' <summary>
    ''' Sends one sale line immediately as a one-item batch; unlike SubmitSale it ignores
    ''' sepetsatis.
    ''' </summary>
    Public Overrides Function SubmitBatchItems(ByVal urunadi As String, ByVal barkod As String, ByVal miktar As String, ByVal deptid As String, ByVal satirfiyati As String, ByVal kdv As String, ByVal indirim As String) As String
        TranPrms.ReqTag = MessageTags.msgREQ_BatchTran
        TranPrms.reqMem = Nothing
        TranPrms.rspMem = Nothing

        Dim batchData As String = EcrTexts.kt()
        Dim kk As Integer = 1

        batchData &= EcrTexts.age()
        batchData &= EcrTexts.mr()
        batchData &= EcrTexts.agf()
        batchData &= EcrTexts.agg()
        batchData &= EcrTexts.agh()
        batchData &= EcrTexts.agf()
        batchData &= EcrTexts.agi()
        ' Unlike SubmitSale, the agi() slot holds the fixed afr() and the padded department id
        ' moves to the agp() slot below.
        batchData &= EcrTexts.afr()
        batchData &= EcrTexts.agf()
        batchData &= EcrTexts.agj()
        batchData &= EcrTexts.kt()
        batchData &= EcrTexts.agf()
        batchData &= EcrTexts.agk()
        batchData &= EcrTexts.kt()
        batchData &= EcrTexts.agf()
        batchData &= EcrTexts.agl()
        batchData &= EcrTexts.afq()
        batchData &= EcrTexts.agf()
        batchData &= EcrTexts.agm()
        batchData &= Convert.ToString(Convert.ToDouble(miktar) * 1000).PadLeft(8, "0"c)
        batchData &= EcrTexts.agf()
        batchData &= EcrTexts.agn()
        batchData &= Convert.ToString(Convert.ToDouble(satirfiyati) * 100).PadLeft(10, "0"c)
        batchData &= EcrTexts.agf()
        batchData &= EcrTexts.ago()
        batchData &= EcrTexts.kt()
        batchData &= EcrTexts.agf()
        batchData &= EcrTexts.agp()
        ' The department id is padded to two digits, so "3" becomes "03".
        batchData &= deptid.PadLeft(2, "0"c)
        batchData &= EcrTexts.agf()
        batchData &= EcrTexts.agq()
        Dim utf8 As Encoding = New UTF8Encoding()
        Dim bytes As Byte() = utf8.GetBytes(urunadi)
        batchData &= EcrState.kb(bytes, bytes.Length)
        batchData &= EcrTexts.agf()
        batchData &= EcrTexts.agr()
        batchData &= EcrTexts.kt()
        batchData &= EcrTexts.agf()
        batchData &= EcrTexts.ags()
        batchData &= EcrTexts.kt()
        batchData &= EcrTexts.agf()
        batchData &= EcrTexts.agt()
        batchData &= EcrTexts.agf()
        batchData &= EcrTexts.agu()

        If kk > 0 Then
            batchData &= EcrTexts.agf()
            batchData &= EcrTexts.agf()
        End If
        TranPrms.reqMem.BatchItemsCount = kk.ToString
        TranPrms.reqMem.BatchItemsDetail = batchData

        EcrState.sonuc = EcrNative.ck(TranPrms.ReqTag, TranPrms.reqMem, TranPrms.rspMem)

        EcrState.zno = CInt(TranPrms.rspMem.ZNum)

        EcrState.fisno = CInt(TranPrms.rspMem.ReceiptNum)

        Return EcrState.sonuc
    End Function

    ''' <summary>
    ''' Sends a cashier login with the given id and password and returns the result; the report
    ''' methods call this with mq() and nb() after printing.
    ''' </summary>
    Public Overrides Function Login(ByVal kullanicikodu As String, ByVal sifre As String) As String
        Dim env As New RequestEnvelope
        env.ReqTag = MessageTags.msgREQ_CashierLogin
        env.reqMem = Nothing
        env.rspMem = Nothing
        env.reqMem.CashierId = kullanicikodu
        env.reqMem.CashierPwd = sifre
        EcrState.sonuc = EcrNative.ck(env.ReqTag, env.reqMem, env.rspMem)

        Return EcrState.sonuc
    End Function

    ''' <summary>
    ''' Sends a cashier logout with no request fields.
    ''' </summary>
    Public Overrides Function Logout() As String
        Dim env As New RequestEnvelope
        env.ReqTag = MessageTags.msgREQ_CashierLogout
        env.reqMem = Nothing
        env.rspMem = Nothing
        EcrState.sonuc = EcrNative.ck(env.ReqTag, env.reqMem, env.rspMem)

        Return EcrState.sonuc
    End Function

    ''' <summary>
    ''' Sends a DoTran request of process type agw() with the barcode as TranId and ItemName copied
    ''' from TranPrms.
    ''' </summary>
    Public Overrides Function GetTranInfo(ByVal barkod As String) As String
        Dim env As New RequestEnvelope
        env.ReqTag = MessageTags.msgREQ_DoTran
        env.reqMem = Nothing
        env.rspMem = Nothing
        env.reqMem.ProcessType = EcrTexts.agw()
        env.reqMem.TranId = barkod

        env.reqMem.ItemName = TranPrms.reqMem.ItemName

        EcrState.sonuc = EcrNative.ck(env.ReqTag, env.reqMem, env.rspMem)

        EcrState.zno = CInt(env.rspMem.ZNum)

        EcrState.fisno = CInt(env.rspMem.ReceiptNum)
        Return EcrState.sonuc
    End Function

    ''' <summary>
    ''' Sends a DoTran rate adjustment of process type agx() for the item identified by TranPrms'
    ''' TranId and ItemName.
    ''' </summary>
    Public Overrides Function SetTaxRate(ByVal indirimorani As String, ByVal deger As String) As String
        Dim env As New RequestEnvelope
        env.ReqTag = MessageTags.msgREQ_DoTran
        env.reqMem = Nothing
        env.rspMem = Nothing

        env.reqMem.ProcessType = EcrTexts.agx()
        ' The rate is scaled by 100 and padded to 6: "10" → "1000" → "001000". The deger argument
        ' is not placed in the request.
        env.reqMem.Rate = CStr(CDbl(indirimorani) * 100).PadLeft(6, "0"c)
        ' TranId and ItemName come from TranPrms, which many other methods reset, so the target
        ' item is whatever the last TranPrms user left.
        env.reqMem.TranId = TranPrms.reqMem.TranId
        env.reqMem.ItemName = TranPrms.reqMem.ItemName
        EcrState.sonuc = EcrNative.ck(env.ReqTag, env.reqMem, env.rspMem)

        EcrState.zno = CInt(env.rspMem.ZNum)

        EcrState.fisno = CInt(env.rspMem.ReceiptNum)
        Return EcrState.sonuc
    End Function

    ''' <summary>
    ''' Sends a DoTran amount adjustment of process type agy(), for the item named by TranPrms.
    ''' </summary>
    Public Overrides Function SetAmountTran(ByVal indirimunitfiyati As String, ByVal deger1 As String) As String
        Dim env As New RequestEnvelope
        env.ReqTag = MessageTags.msgREQ_DoTran
        env.reqMem = Nothing
        env.rspMem = Nothing

        env.reqMem.ProcessType = EcrTexts.agy()
        ' The amount is scaled by 100 and padded to 6: "2.5" → "250" → "000250".
        env.reqMem.Amount = CStr(CDbl(indirimunitfiyati) * 100).PadLeft(6, "0"c)
        env.reqMem.ItemName = TranPrms.reqMem.ItemName
        env.reqMem.TranId = TranPrms.reqMem.TranId
        EcrState.sonuc = EcrNative.ck(env.ReqTag, env.reqMem, env.rspMem)

        EcrState.zno = CInt(env.rspMem.ZNum)

        EcrState.fisno = CInt(env.rspMem.ReceiptNum)
        Return EcrState.sonuc
    End Function

    ''' <summary>
    ''' Builds the same request as SetAmountTran: process type agy() with an amount padded to 6
    ''' digits.
    ''' </summary>
    Public Overrides Function SetAmountFromTran(ByVal artirimunitfiyati As String) As String
        Dim env As New RequestEnvelope
        env.ReqTag = MessageTags.msgREQ_DoTran
        env.reqMem = Nothing
        env.rspMem = Nothing
        env.reqMem.ProcessType = EcrTexts.agy()
        env.reqMem.Amount = CStr(CDbl(artirimunitfiyati) * 100).PadLeft(6, "0"c)
        env.reqMem.ItemName = TranPrms.reqMem.ItemName
        env.reqMem.TranId = TranPrms.reqMem.TranId
        EcrState.sonuc = EcrNative.ck(env.ReqTag, env.reqMem, env.rspMem)

        EcrState.zno = CInt(env.rspMem.ZNum)

        EcrState.fisno = CInt(env.rspMem.ReceiptNum)
        Return EcrState.sonuc
    End Function

    ''' <summary>
    ''' Builds the same request as SetTaxRate: process type agx() with a rate scaled by 100 and
    ''' padded to 6 digits.
    ''' </summary>
    Public Overrides Function SetRateTran(ByVal artirimoran As String) As String
        Dim env As New RequestEnvelope
        env.ReqTag = MessageTags.msgREQ_DoTran
        env.reqMem = Nothing
        env.rspMem = Nothing

        env.reqMem.ProcessType = EcrTexts.agx()
        env.reqMem.Rate = CStr(CDbl(artirimoran) * 100).PadLeft(6, "0"c)
        env.reqMem.TranId = TranPrms.reqMem.TranId
        env.reqMem.ItemName = TranPrms.reqMem.ItemName
        EcrState.sonuc = EcrNative.ck(env.ReqTag, env.reqMem, env.rspMem)

        EcrState.zno = CInt(env.rspMem.ZNum)

        EcrState.fisno = CInt(env.rspMem.ReceiptNum)
        Return EcrState.sonuc
    End Function

    ''' <summary>
    ''' Like each report method below, this switches the terminal mode to afu() via TranPrms, sends
    ''' a PrintReport request whose ReportType is agz() formatted with a fixed number, then logs in
    ''' with mq() and nb().
    ''' </summary>
    Public Overrides Function PrintZReport() As String
        TranPrms.ReqTag = MessageTags.msgREQ_ChangeEcrMode
        TranPrms.reqMem = Nothing
        TranPrms.rspMem = Nothing
        ' The mode change result is discarded, so the report request is sent even if the mode
        ' change failed.
        TranPrms.reqMem.EcrMode = EcrTexts.afu()
        ' Device mode is changed to non-fiscal
        EcrNative.ck(TranPrms.ReqTag, TranPrms.reqMem, TranPrms.rspMem)
        ' Prepare Report Filters
        Dim env As New RequestEnvelope
        env.ReqTag = MessageTags.msgREQ_PrintReport
        env.reqMem = Nothing
        env.rspMem = Nothing
        ' ReportType is agz() with 1048576 substituted for its placeholder by String.Format.
        env.reqMem.ReportType = String.Format(EcrTexts.agz(), 1048576)
        EcrState.sonuc = EcrNative.ck(env.ReqTag, env.reqMem, env.rspMem)
        ' Login overwrites EcrState.sonuc, so this method returns the login result, not the report
        ' result.
        Login(EcrTexts.mq(), EcrTexts.nb())

        Return EcrState.sonuc
    End Function

    ''' <summary>
    ''' Same sequence as PrintZReport with 2097152 in ReportType; the returned value is the Login
    ''' result.
    ''' </summary>
    Public Overrides Function PrintXReport() As String
        TranPrms.ReqTag = MessageTags.msgREQ_ChangeEcrMode
        TranPrms.reqMem = Nothing
        TranPrms.rspMem = Nothing
        TranPrms.reqMem.EcrMode = EcrTexts.afu()
        EcrNative.ck(TranPrms.ReqTag, TranPrms.reqMem, TranPrms.rspMem)
        ' Prepare Report Filters
        Dim env As New RequestEnvelope
        env.ReqTag = MessageTags.msgREQ_PrintReport
        env.reqMem = Nothing
        env.rspMem = Nothing
        env.reqMem.ReportType = String.Format(EcrTexts.agz(), 2097152)
        EcrState.sonuc = EcrNative.ck(env.ReqTag, env.reqMem, env.rspMem)
        Login(EcrTexts.mq(), EcrTexts.nb())
        Return EcrState.sonuc
    End Function

    ''' <summary>
    ''' Same sequence with 5242880 in ReportType; the Din argument is not placed in the request.
    ''' </summary>
    Public Overrides Function PrintDailyReport(ByVal Din As String) As String
        TranPrms.ReqTag = MessageTags.msgREQ_ChangeEcrMode
        TranPrms.reqMem = Nothing
        TranPrms.rspMem = Nothing
        TranPrms.reqMem.EcrMode = EcrTexts.afu()
        ' Device mode is changed to non-fiscal
        EcrNative.ck(TranPrms.ReqTag, TranPrms.reqMem, TranPrms.rspMem)
        ' Prepare Report Filters
        Dim env As New RequestEnvelope
        env.ReqTag = MessageTags.msgREQ_PrintReport
        env.reqMem = Nothing
        env.rspMem = Nothing
        env.reqMem.ReportType = String.Format(EcrTexts.agz(), 5242880)
        EcrState.sonuc = EcrNative.ck(env.ReqTag, env.reqMem, env.rspMem)
        Login(EcrTexts.mq(), EcrTexts.nb())

        Return EcrState.sonuc
    End Function

    ''' <summary>
    ''' Reports over a date range: both dates are parsed with Convert.ToDateTime and reformatted
    ''' with afx(), with start time afy() and end time aha().
    ''' </summary>
    Public Overrides Function PrintDateRangeReport(ByVal tarih1 As String, ByVal tarih2 As String, ByVal sadece As String) As String
        TranPrms.ReqTag = MessageTags.msgREQ_ChangeEcrMode
        TranPrms.reqMem = Nothing
        TranPrms.rspMem = Nothing
        TranPrms.reqMem.EcrMode = EcrTexts.afu()
        EcrNative.ck(TranPrms.ReqTag, TranPrms.reqMem, TranPrms.rspMem)
        ' Prepare Report Filters
        Dim env As New RequestEnvelope
        env.ReqTag = MessageTags.msgREQ_PrintReport
        env.reqMem = Nothing
        env.rspMem = Nothing
        ' An unparseable tarih1 or tarih2 throws from Convert.ToDateTime after the mode change has
        ' already been sent.
        env.reqMem.StartDate = Convert.ToDateTime(tarih1).ToString(EcrTexts.afx())
        env.reqMem.EndDate = Convert.ToDateTime(tarih2).ToString(EcrTexts.afx())
        env.reqMem.StartTime = EcrTexts.afy()
        env.reqMem.EndTime = EcrTexts.aha()
        env.reqMem.ReportType = String.Format(EcrTexts.agz(), 3416065)
        EcrState.sonuc = EcrNative.ck(env.ReqTag, env.reqMem, env.rspMem)
        Login(EcrTexts.mq(), EcrTexts.nb())
        Return EcrState.sonuc
    End Function

    ''' <summary>
    ''' Reports over a Z-number range with 3411970 in ReportType; both ends are padded to 4 digits,
    ''' so "7" becomes "0007".
    ''' </summary>
    Public Overrides Function PrintZRangeReport(ByVal zno1 As String, ByVal zno2 As String, ByVal din1 As String, ByVal din2 As String, ByVal sadece As String) As String
        TranPrms.ReqTag = MessageTags.msgREQ_ChangeEcrMode
        TranPrms.reqMem = Nothing
        TranPrms.rspMem = Nothing

        TranPrms.reqMem.EcrMode = EcrTexts.afu()
        EcrNative.ck(TranPrms.ReqTag, TranPrms.reqMem, TranPrms.rspMem)
        ' Prepare Report Filters
        Dim env As New RequestEnvelope
        env.ReqTag = MessageTags.msgREQ_PrintReport
        env.reqMem = Nothing
        env.rspMem = Nothing

        env.reqMem.StartZNo = zno1.PadLeft(4, "0"c) ' Start Z No

        env.reqMem.EndZNo = zno2.PadLeft(4, "0"c) ' End Z No
        env.reqMem.ReportType = String.Format(EcrTexts.agz(), 3411970)
        EcrState.sonuc = EcrNative.ck(env.ReqTag, env.reqMem, env.rspMem)
        Login(EcrTexts.mq(), EcrTexts.nb())
        Return EcrState.sonuc
    End Function

    ''' <summary>
    ''' Reports a single receipt: start and end Z are the same padded zno, and start and end receipt
    ''' are the same padded fisno.
    ''' </summary>
    Public Overrides Function PrintReceiptRangeReport(ByVal fisno As String, ByVal zno As String, ByVal bitis As String) As String
        TranPrms.ReqTag = MessageTags.msgREQ_ChangeEcrMode
        TranPrms.reqMem = Nothing
        TranPrms.rspMem = Nothing
        TranPrms.reqMem.EcrMode = EcrTexts.afu()
        EcrNative.ck(TranPrms.ReqTag, TranPrms.reqMem, TranPrms.rspMem)
        ' Prepare Report Filters
        Dim env As New RequestEnvelope
        env.ReqTag = MessageTags.msgREQ_PrintReport
        env.reqMem = Nothing
        env.rspMem = Nothing

        ' The range collapses to one point, for example zno "5" and fisno "42" give Z "0005" to
        ' "0005" and receipt "000042" to "000042".
        env.reqMem.StartZNo = zno.PadLeft(4, "0"c)
        env.reqMem.EndZNo = zno.PadLeft(4, "0"c)
        env.reqMem.StartRNo = fisno.PadLeft(6, "0"c)
        env.reqMem.EndRNo = fisno.PadLeft(6, "0"c)

        env.reqMem.ReportType = String.Format(EcrTexts.agz(), 3416066)
        EcrState.sonuc = EcrNative.ck(env.ReqTag, env.reqMem, env.rspMem)
        Login(EcrTexts.mq(), EcrTexts.nb())
        Return EcrState.sonuc
    End Function

    ''' <summary>
    ''' Reports between two dates, without times, with 4194561 in ReportType.
    ''' </summary>
    Public Overrides Function PrintDateReport(ByVal baslangic As String, ByVal bitis As String) As String
        TranPrms.ReqTag = MessageTags.msgREQ_ChangeEcrMode
        TranPrms.reqMem = Nothing
        TranPrms.rspMem = Nothing
        TranPrms.reqMem.EcrMode = EcrTexts.afu()
        EcrNative.ck(TranPrms.ReqTag, TranPrms.reqMem, TranPrms.rspMem)
        ' Prepare Report Filters
        Dim env As New RequestEnvelope
        env.ReqTag = MessageTags.msgREQ_PrintReport
        env.reqMem = Nothing
        env.rspMem = Nothing
        env.reqMem.StartDate = Convert.ToDateTime(baslangic).ToString(EcrTexts.afx())
        env.reqMem.EndDate = Convert.ToDateTime(bitis).ToString(EcrTexts.afx())
        env.reqMem.ReportType = String.Format(EcrTexts.agz(), 4194561)
        EcrState.sonuc = EcrNative.ck(env.ReqTag, env.reqMem, env.rspMem)
        Login(EcrTexts.mq(), EcrTexts.nb())
        Return EcrState.sonuc
    End Function

    ''' <summary>
    ''' Reports over a Z range, with ends padded to 4 digits and 4194565 in ReportType.
    ''' </summary>
    Public Overrides Function PrintZRangeSummary(ByVal baslangicZNo As String, ByVal bitisZNo As String) As String
        TranPrms.ReqTag = MessageTags.msgREQ_ChangeEcrMode
        TranPrms.reqMem = Nothing
        TranPrms.rspMem = Nothing
        TranPrms.reqMem.EcrMode = EcrTexts.afu()
        EcrNative.ck(TranPrms.ReqTag, TranPrms.reqMem, TranPrms.rspMem)
        ' Prepare Report Filters
        Dim env As New RequestEnvelope
        env.ReqTag = MessageTags.msgREQ_PrintReport
        env.reqMem = Nothing
        env.rspMem = Nothing
        env.reqMem.StartZNo = baslangicZNo.PadLeft(4, "0"c) ' Start Z No
        env.reqMem.EndZNo = bitisZNo.PadLeft(4, "0"c) ' End Z No

        env.reqMem.ReportType = String.Format(EcrTexts.agz(), 4194565)
        EcrState.sonuc = EcrNative.ck(env.ReqTag, env.reqMem, env.rspMem)
        Login(EcrTexts.mq(), EcrTexts.nb())
        Return EcrState.sonuc
    End Function

    ''' <summary>
    ''' Same mode-change, report and login sequence with 3211264 in ReportType and no filters.
    ''' </summary>
    Public Overrides Function PrintEndOfDay() As String
        TranPrms.ReqTag = MessageTags.msgREQ_ChangeEcrMode
        TranPrms.reqMem = Nothing
        TranPrms.rspMem = Nothing
        TranPrms.reqMem.EcrMode = EcrTexts.afu()
        EcrNative.ck(TranPrms.ReqTag, TranPrms.reqMem, TranPrms.rspMem)
        ' Prepare Report Filters
        Dim env As New RequestEnvelope
        env.ReqTag = MessageTags.msgREQ_PrintReport
        env.reqMem = Nothing
        env.rspMem = Nothing
        env.reqMem.ReportType = String.Format(EcrTexts.agz(), 3211264)
        EcrState.sonuc = EcrNative.ck(env.ReqTag, env.reqMem, env.rspMem)
        Login(EcrTexts.mq(), EcrTexts.nb())
        Return EcrState.sonuc
    End Function

    ''' <summary>
    ''' Sends a payment and, when its result is mq(), prints the optional texts and closes the
    ''' document if nothing remains to be paid.
    ''' </summary>
    Public Overrides Function ProcessPayment(ByVal karttipi As String, ByVal vkn As String, ByVal seri As String, ByVal odemetoplam As String, ByVal musteriadi As String, ByVal tutar As String, ByVal tarih As String, ByVal aciklamalar As String) As String
        Dim env As New RequestEnvelope
        env.ReqTag = MessageTags.msgREQ_DoPayment
        env.reqMem = Nothing
        env.rspMem = Nothing
        ' The paid total travels in hundredths: "99.9" becomes 9990.
        env.reqMem.Amount = CStr(CDbl(odemetoplam) * 100)
        If karttipi = EcrTexts.ahb() Then
            env.reqMem.PaymentType = EcrTexts.afr()
        ElseIf karttipi = EcrTexts.ahc() Then
            env.reqMem.PaymentType = EcrTexts.aft()
        ElseIf karttipi = EcrTexts.od() Then
            env.reqMem.PaymentType = EcrTexts.afu()
        ElseIf karttipi = EcrTexts.ls() Then
            env.reqMem.PaymentType = EcrTexts.afu()
        ElseIf karttipi = EcrTexts.oj() Then
            env.reqMem.PaymentType = EcrTexts.afs()
        End If
        env.reqMem.PaymentType = karttipi
        EcrState.sonuc = EcrNative.ck(env.ReqTag, env.reqMem, env.rspMem)
        ' A TranStatus matching pb() returns ahd() at once, before the result is checked and
        ' before any text is printed.
        If Convert.ToString(env.rspMem.TranStatus) = EcrTexts.pb() Then
            Return EcrTexts.ahd()
        End If
        ' Any result other than mq() is returned unchanged, with nothing printed.
        If EcrState.sonuc <> EcrTexts.mq() Then
            Return EcrState.sonuc
        Else
            ' Each PrintFreeText call overwrites EcrState.sonuc, so the value returned at the end
            ' is from the last terminal call made.
            PrintFreeText(EcrTexts.ahe())
            If tutar <> EcrTexts.kt() Then
                PrintFreeText(tutar)
            End If

            If tarih <> EcrTexts.kt() Then
                PrintFreeText(tarih)
            End If

            If aciklamalar <> EcrTexts.kt() Then
                PrintFreeText(aciklamalar)
            End If

            ' The closing ahe() line is printed when at least one of the three texts differs from
            ' kt() as a whole concatenation, matching the opening ahe() printed above.
            If (tutar & tarih & aciklamalar) <> EcrTexts.kt() Then
                PrintFreeText(EcrTexts.ahe())
            End If

            PrintFixedFreeText()

            ' yh(), yj() and yk() are removed from RemainAmount and Val reads the rest. A
            ' remainder read as 0 or less, such as "0", closes the document, while "1500" leaves
            ' it open for another payment.
            If Val(Replace(Replace(Replace(env.rspMem.RemainAmount, EcrTexts.yh(), EcrTexts.kt()), EcrTexts.yj(), EcrTexts.kt()), EcrTexts.yk(), EcrTexts.kt())) <= 0 Then
                Dim closeEnv As New RequestEnvelope
                closeEnv.ReqTag = MessageTags.msgREQ_CloseDocument
                closeEnv.reqMem = Nothing
                closeEnv.rspMem = Nothing
                EcrState.sonuc = EcrNative.ck(closeEnv.ReqTag, closeEnv.reqMem, closeEnv.rspMem)
            End If

            ' Without a close this is the PrintFixedFreeText result; with a close it is the close
            ' result.
            Return EcrState.sonuc
        End If
    End Function

    ''' <summary>
    ''' Requests the bank list using TranPrms and returns only the result, leaving the data in
    ''' TranPrms.rspMem.
    ''' </summary>
    Public Overrides Function GetBankList() As String
        TranPrms.ReqTag = MessageTags.msgREQ_GetBankList
        TranPrms.reqMem = Nothing
        TranPrms.rspMem = Nothing
        EcrState.sonuc = EcrNative.ck(TranPrms.ReqTag, TranPrms.reqMem, TranPrms.rspMem)
        Return EcrState.sonuc
    End Function

    ''' <summary>
    ''' Requests the meal application list using TranPrms; the list stays in TranPrms.rspMem and
    ''' only the result is returned.
    ''' </summary>
    Public Overrides Function GetMealAppList() As String
        TranPrms.ReqTag = MessageTags.msgREQ_GetMealAppList
        TranPrms.reqMem = Nothing
        TranPrms.rspMem = Nothing
        EcrState.sonuc = EcrNative.ck(TranPrms.ReqTag, TranPrms.reqMem, TranPrms.rspMem)
        Return EcrState.sonuc
    End Function

    ''' <summary>
    ''' Reads the VAT rates and returns them as eight integers joined by zy(), using the same
    ''' 4-character slicing as GetExchangeRates.
    ''' </summary>
    Public Overrides Function GetVatRatesText() As String
        Dim env As New RequestEnvelope
        env.ReqTag = MessageTags.msgREQ_GetVatRates
        env.reqMem = Nothing
        env.rspMem = Nothing
        EcrState.sonuc = EcrNative.ck(env.ReqTag, env.reqMem, env.rspMem)

        EcrState.sonuc = env.rspMem.VatRates
        EcrState.sonuc = CInt(Mid(EcrState.sonuc, 1, 4)) & EcrTexts.zy() & CInt(Mid(EcrState.sonuc, 5, 4)) & EcrTexts.zy() & CInt(Mid(EcrState.sonuc, 9, 4)) & EcrTexts.zy() & CInt(Mid(EcrState.sonuc, 13, 4)) & EcrTexts.zy() & CInt(Mid(EcrState.sonuc, 17, 4)) & EcrTexts.zy() & CInt(Mid(EcrState.sonuc, 21, 4)) & EcrTexts.zy() & CInt(Mid(EcrState.sonuc, 25, 4)) & EcrTexts.zy() & CInt(Mid(EcrState.sonuc, 29, 4))

        Return EcrState.sonuc
    End Function

    ''' <summary>
    ''' Reads VAT rates and the department list, fills EcrState.deps, and returns one text record
    ''' per department with its fields separated by zy() and each record ended by zx().
    ''' </summary>
    Public Overrides Function LoadVatRates() As String
        Dim env As New RequestEnvelope
        env.ReqTag = MessageTags.msgREQ_GetVatRates
        env.reqMem = Nothing
        env.rspMem = Nothing
        EcrState.sonuc = EcrNative.ck(env.ReqTag, env.reqMem, env.rspMem)

        EcrState.sonuc = env.rspMem.VatRates
        ' vats holds eight entries (indices 0–7), each a 4-character slice turned to a number by
        ' Val, so "0180" gives "180" and a short response gives "0".
        Dim vats(7) As String
        vats(0) = CStr(Val(Mid(EcrState.sonuc, 1, 4)))
        vats(1) = CStr(Val(Mid(EcrState.sonuc, 5, 4)))
        vats(2) = CStr(Val(Mid(EcrState.sonuc, 9, 4)))
        vats(3) = CStr(Val(Mid(EcrState.sonuc, 13, 4)))
        vats(4) = CStr(Val(Mid(EcrState.sonuc, 17, 4)))
        vats(5) = CStr(Val(Mid(EcrState.sonuc, 21, 4)))
        vats(6) = CStr(Val(Mid(EcrState.sonuc, 25, 4)))
        vats(7) = CStr(Val(Mid(EcrState.sonuc, 29, 4)))

        TranPrms.ReqTag = MessageTags.msgREQ_GetDepList
        TranPrms.reqMem = Nothing
        TranPrms.rspMem = Nothing

        EcrState.sonuc = EcrNative.ck(TranPrms.ReqTag, TranPrms.reqMem, TranPrms.rspMem)

        ' DepartmentInfo is passed through DecodeText to re-read its characters as UTF-8 before
        ' splitting.
        EcrState.sonuc = CStr(DecodeText(TranPrms.rspMem.DepartmentInfo))

        ' Records are split on ahf(); the last piece after the final separator is not processed by
        ' the loop below.
        Dim depRecords() As String = EcrState.sonuc.Split(New String() {EcrTexts.ahf()}, StringSplitOptions.None)
        EcrState.sonuc = EcrTexts.kt()
        Dim deps As String = EcrTexts.kt()
        ' deps gets one slot per split piece, while the loop fills all but the last, so the final
        ' slot keeps default values.
        ReDim EcrState.deps(depRecords.Length - 1)
        ' The VAT rate is characters 2 to 4 of the fourth field, for example "0180" → "180" → 180;
        ' a record with fewer than four fields throws IndexOutOfRangeException.
        For i As Integer = 0 To depRecords.Length - 2
            Dim depRecord As String = depRecords(i)
            Dim fields() As String = depRecord.Split(New String() {EcrTexts.yh()}, StringSplitOptions.None)
            EcrState.deps(i).kdvorani = CInt(Mid(fields(3), 2, 3))
            Dim oran As Integer = CInt(Val(Mid(fields(3), 2, 3)))

            ' The department's kdvid is the index in vats whose text compares numerically equal to
            ' the rate, so with vats(2) = "180" a rate of 180 gives 2; no match gives -1.
            EcrState.deps(i).kdvid = Array.FindIndex(vats, Function(s) s = oran)
            EcrState.deps(i).isim = fields(1)
            EcrState.deps(i).limit = 10000
            EcrState.deps(i).yemek = False
            ' Fields are written in the order kdvid, kdvorani, isim, limit, yemek, every
            ' department getting limit 10000 and yemek False.
            deps = deps & EcrState.deps(i).kdvid & EcrTexts.zy() & EcrState.deps(i).kdvorani & EcrTexts.zy() & EcrState.deps(i).isim & EcrTexts.zy() & EcrState.deps(i).limit & EcrTexts.zy() & EcrState.deps(i).yemek & EcrTexts.zx()
        Next
        Return deps
    End Function

    ''' <summary>
    ''' Sends one SetDepList request per department parsed from Deger, and returns only the last
    ''' request's result.
    ''' </summary>
    Public Overrides Function SetDepartmentList(ByVal Deger As String) As String
        TranPrms.ReqTag = MessageTags.msgREQ_SetDepList
        TranPrms.reqMem = Nothing
        TranPrms.rspMem = Nothing
        ' Deger is "~"-separated records of "|"-separated fields: field 0 is the VAT index, field
        ' 2 the name, field 3 the limit.
        Dim splitn() As String = Deger.Split("~"c)

        Dim i As Integer = 0
        ' The last "~" piece is skipped, so input is expected to end with "~": "0|x|Food|100~"
        ' sends one department, with id 1 and VAT group 1. With no records nothing is sent and the
        ' previous EcrState.sonuc is returned.
        For i = 0 To splitn.Length - 2
            Dim depRecord As String = splitn(i)
            Dim fields() As String = depRecord.Split("|"c)
            TranPrms.reqMem.DepartmentId = CStr(i + 1)
            ' The VAT group is one more than the index given, so index 0 is sent as group "1".
            TranPrms.reqMem.VatGroup = CStr(CDbl(fields(0)) + 1)
            Dim utf8 As Encoding = New UTF8Encoding()
            Dim bytes As Byte() = utf8.GetBytes(fields(2))
            TranPrms.reqMem.ItemName = EcrState.kb(bytes, bytes.Length)
            TranPrms.reqMem.Amount = CStr(1)
            TranPrms.reqMem.DepLimitAmount = fields(3)
            EcrState.sonuc = EcrNative.ck(TranPrms.ReqTag, TranPrms.reqMem, TranPrms.rspMem)
        Next
        ' Failures on earlier records are overwritten by later ones, so only the last outcome
        ' reaches the caller.
        Return EcrState.sonuc
    End Function

    ''' <summary>
    ''' Sends a heartbeat about every 60 seconds until cancellation or until EcrNative.cn() returns
    ''' False; ConnectTerminal runs it on g_Thread.
    ''' </summary>
    Public Sub HeartbeatLoop(ByVal cancelToken As CancellationToken)
        While Not cancelToken.IsCancellationRequested
            ' Sixty 1-second sleeps let the loop notice cancellation or EcrNative.cn() returning
            ' False within about a second, instead of after a full minute.
            For i As Integer = 0 To 59
                If Not EcrNative.cn() Or cancelToken.IsCancellationRequested Then
                    Return
                End If
                System.Threading.Thread.Sleep(1000)
            Next

            ' Holding lockObj keeps the heartbeat from overlapping with any other code that takes
            ' the same lock, and EcrNative.cn() is checked again inside it.
            SyncLock lockObj
                If EcrNative.cn() Then
                    Dim reqMsg As EcrMessage = Nothing
                    Dim rspMsg As EcrMessage = Nothing
                    EcrNative.ck(MessageTags.msgREQ_HeartBeat, reqMsg, rspMsg)
                End If
            End SyncLock
        End While
    End Sub

    ''' <summary>
    ''' This and the other GetUnsupported methods return ahg() without contacting the terminal and
    ''' ignore their arguments.
    ''' </summary>
    Public Overrides Function GetUnsupportedFour(ByVal personelno As String, ByVal isim As String, ByVal soyisim As String, ByVal meslek As String) As String
        Return EcrTexts.ahg()
    End Function

    Public Overrides Function GetUnsupportedTwo(ByVal kartno As String, ByVal sifre As String) As String
        Return EcrTexts.ahg()
    End Function

    Public Overrides Function GetUnsupportedNone() As String
        Return EcrTexts.ahg()
    End Function

    Public Overrides Function GetUnsupportedOne(ByVal sicilno As String) As String
        Return EcrTexts.ahg()
    End Function

    Public Overrides Function GetUnsupportedOneAlt(ByVal fiyatseviyesi As String) As String
        Return EcrTexts.ahg()
    End Function

    ''' <summary>
    ''' This and the other PayWith wrappers call ProcessPayment with a fixed karttipi value and pass
    ''' 0 as both vkn and seri, which VB converts to the string "0".
    ''' </summary>
    Public Overrides Function PayWithType(ByVal odemetoplam As String, ByVal musteriadi As String, ByVal tutar As String, ByVal tarih As String, ByVal aciklamalar As String) As String
        ' afr() is passed as karttipi, and the ek arguments of the wrappers are not forwarded.
        Return ProcessPayment(EcrTexts.afr(), 0, 0, odemetoplam, musteriadi, tutar, tarih, aciklamalar)
    End Function

    Public Overrides Function PayWithTypeAndDetails(ByVal odemetoplam As String, ByVal ek1 As String, ByVal ek2 As String, ByVal musteriadi As String, ByVal tutar As String, ByVal tarih As String, ByVal aciklamalar As String) As String
        Return ProcessPayment(EcrTexts.aft(), 0, 0, odemetoplam, musteriadi, tutar, tarih, aciklamalar)
    End Function

    Public Overrides Function PayWithTypeB(ByVal odemetoplam As String, ByVal musteriadi As String, ByVal tutar As String, ByVal tarih As String, ByVal aciklamalar As String) As String
        Return ProcessPayment(EcrTexts.afw(), 0, 0, odemetoplam, musteriadi, tutar, tarih, aciklamalar)
    End Function

    Public Overrides Function OpenSaleWithCommission(ByVal odemetoplam As String, ByVal ek As String, ByVal musteriadi As String, ByVal tutar As String, ByVal tarih As String, ByVal aciklamalar As String) As String
        Return ProcessPayment(EcrTexts.afu(), 0, 0, odemetoplam, musteriadi, tutar, tarih, aciklamalar)
    End Function

    Public Overrides Function PayWithTypeD(ByVal odemetoplam As String, ByVal musteriadi As String, ByVal tutar As String, ByVal tarih As String, ByVal aciklamalar As String) As String
        Return ProcessPayment(EcrTexts.afs(), 0, 0, odemetoplam, musteriadi, tutar, tarih, aciklamalar)
    End Function

    Public Overrides Function GetUnsupportedFive(ByVal onbellekkimliksayisi As String, ByVal fbuyuklugu As String, ByVal antialiasing As String, ByVal elyazisi As String, ByVal ceviriYon As String) As String
        Return EcrTexts.ahg()
    End Function

    Public Overrides Function GetUnsupportedFiveAlt(ByVal onbellekkimliksayisi As String, ByVal Lang As String, ByVal mesajsayisi As String, ByVal welcomeMesajSayisi As String, ByVal fbmesajsayisi As String) As String
        Return EcrTexts.ahg()
    End Function

    Public Overrides Function GetUnsupportedFiveBeta(ByVal onbellekkimliksayisi As String, ByVal Gif As String, ByVal resimSure As String, ByVal istasyonAdi As String, ByVal iroadkayar As String) As String
        Return EcrTexts.ahg()
    End Function

    Public Overrides Function PayWithTypeE(ByVal odemetoplam As String, ByVal musteriadi As String, ByVal tutar As String, ByVal tarih As String, ByVal aciklamalar As String) As String
        Return ProcessPayment(EcrTexts.afw(), 0, 0, odemetoplam, musteriadi, tutar, tarih, aciklamalar)
    End Function

    Public Overrides Function PayWithTypeF(ByVal odemetoplam As String, ByVal musteriadi As String, ByVal tutar As String, ByVal tarih As String, ByVal aciklamalar As String) As String
        Return ProcessPayment(EcrTexts.afv(), 0, 0, odemetoplam, musteriadi, tutar, tarih, aciklamalar)
    End Function

    Public Overrides Function GetUnsupportedFiveGamma(ByVal onbellekkimliksayisi As String, ByVal basamaksayisi As String, ByVal menulerinSirasi As String, ByVal ortaliyor As String, ByVal menuArkaPlanRengi As String) As String
        Return EcrTexts.ahg()
    End Function

    Public Overrides Function PayWithTypeG(ByVal odemetoplam As String, ByVal musteriadi As String, ByVal tutar As String, ByVal tarih As String, ByVal aciklamalar As String) As String
        Return ProcessPayment(EcrTexts.afu(), 0, 0, odemetoplam, musteriadi, tutar, tarih, aciklamalar)
    End Function

    Public Overrides Function GetUnsupportedOneBeta(ByVal personelsayisi As String) As String
        Return EcrTexts.ahg()
    End Function

    ''' <summary>
    ''' Returns kt() without contacting the terminal.
    ''' </summary>
    Public Overrides Function GetTerminalDate(ByVal personelsicilNo As String) As String
        Return EcrTexts.kt()
    End Function

    Public Overrides Function GetUnsupportedNoneAlt() As String
        Return EcrTexts.ahg()
    End Function

    Public Overrides Function GetUnsupportedOneGamma(ByVal tumpersonelleri_getir As String) As String
        Return EcrTexts.ahg()
    End Function

    Public Overrides Function GetEmptyText() As String
        Return EcrTexts.kt()
    End Function

    ''' <summary>
    ''' Joins the header fields into one text, UTF-8 encodes it through EcrState.kb and sends it as
    ''' HeaderText.
    ''' </summary>
    Public Overrides Function SetHeader(ByVal lokasyonsayisi As String, ByVal logo As String, ByVal logopozisyonu As String, ByVal sonikramesaj As String, ByVal logikramesaj As String, ByVal sirketsayisi As String, ByVal sirketadi As String, ByVal sirketadreslogo As String, ByVal ter As String, ByVal ek As String) As String
        Dim env As New RequestEnvelope
        env.ReqTag = MessageTags.msgREQ_SetHeader
        env.reqMem = Nothing
        env.rspMem = Nothing
        ' Fields are separated by ahh(), except that ahi() stands between sirketsayisi and
        ' sirketadi, and ahh() also ends the text.
        Dim headerText As String = lokasyonsayisi & EcrTexts.ahh() & logo & EcrTexts.ahh() & logopozisyonu & EcrTexts.ahh() & sonikramesaj & EcrTexts.ahh() & logikramesaj & EcrTexts.ahh() & sirketsayisi & EcrTexts.ahi() & sirketadi & EcrTexts.ahh() & sirketadreslogo & EcrTexts.ahh() & ter & EcrTexts.ahh()
        Dim utf8 As Encoding = New UTF8Encoding()

        Dim bytes As Byte() = utf8.GetBytes(headerText)
        headerText = EcrState.kb(bytes, bytes.Length)
        env.reqMem.HeaderText = headerText
        EcrState.sonuc = EcrNative.ck(env.ReqTag, env.reqMem, env.rspMem)
        Return EcrState.sonuc
    End Function

    ''' <summary>
    ''' Sends three SetExchange requests in turn, for the ahj(), ahk() and ahl() currencies at
    ''' indices afr(), aft() and afu(), reusing one envelope.
    ''' </summary>
    Public Overrides Function AddBasketItem(ByVal deger As String, ByVal V_USD_TL As String, ByVal V_Euro_TL As String, ByVal V_SAR_TL As String) As String
        Dim env As New RequestEnvelope
        env.ReqTag = MessageTags.msgREQ_SetExchange
        env.reqMem = Nothing
        env.rspMem = Nothing
        env.reqMem.CurrencyName = EcrTexts.ahj()
        ' Rates are sent as given, left-padded to 10 characters: "32.15" becomes "0000032.15".
        env.reqMem.ExcRate = V_USD_TL.PadLeft(10, "0"c)
        env.reqMem.CurrencyIndex = EcrTexts.afr()
        EcrState.sonuc = EcrNative.ck(env.ReqTag, env.reqMem, env.rspMem)

        env.reqMem.CurrencyName = EcrTexts.ahk()
        env.reqMem.ExcRate = V_Euro_TL.PadLeft(10, "0"c)
        env.reqMem.CurrencyIndex = EcrTexts.aft()
        EcrState.sonuc = EcrNative.ck(env.ReqTag, env.reqMem, env.rspMem)

        env.reqMem.CurrencyName = EcrTexts.ahl()
        env.reqMem.ExcRate = V_SAR_TL.PadLeft(10, "0"c)
        env.reqMem.CurrencyIndex = EcrTexts.afu()
        EcrState.sonuc = EcrNative.ck(env.ReqTag, env.reqMem, env.rspMem)
        Return EcrState.sonuc
    End Function

    ''' <summary>
    ''' Returns the Integer 0, converted to the string "0", without contacting the terminal.
    ''' </summary>
    Public Overrides Function GetZeroResult() As String
        Return 0
    End Function

    ''' <summary>
    ''' Sends an open-drawer request with no request fields and returns its result.
    ''' </summary>
    Public Overrides Function OpenDrawer() As String
        Dim env As New RequestEnvelope
        env.ReqTag = MessageTags.msgREQ_OpenDrawer
        env.reqMem = Nothing
        env.rspMem = Nothing
        EcrState.sonuc = EcrNative.ck(env.ReqTag, env.reqMem, env.rspMem)
        Return EcrState.sonuc
    End Function

    Public Overrides Function GetZeroResultAlt() As String
        Return 0
    End Function

    ''' <summary>
    ''' Turns the string's characters back into bytes with Encoding.Default and decodes those bytes
    ''' as UTF-8, repairing text whose UTF-8 bytes were earlier read as single-byte characters.
    ''' </summary>
    Public Function DecodeText(ByVal deger As String) As Object
        Dim bytes() As Byte

        ' Encoding.Default is the system ANSI code page on .NET Framework but UTF-8 on .NET Core
        ' and later, where this round trip leaves valid text unchanged.
        bytes = System.Text.Encoding.Default.GetBytes(deger)

        Return System.Text.Encoding.UTF8.GetString(bytes)
    End Function
End Class
