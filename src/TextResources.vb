''' <summary>
''' The protocol constants and texts that TerminalService sends to and reads from the register.
''' </summary>
Public Module TextResources
    Public Function GetEmptyString() As String
        Return ""
    End Function
    ''' <summary>The no-error answer, also the echo of a register that is not yet paired.</summary>
    Public Function GetAnswer() As String
        ' Same text as GetDefaultFlag, so a reply compared with either cannot show which of the
        ' two was meant.
        Return "0"
    End Function
    ''' <summary>The echo of a paired register; also the TranId and each batch record's first field.</summary>
    Public Function GetOkcOK() As String
        Return "1"
    End Function
    Public Function GetDefaultFlag() As String
        Return "0"
    End Function
    ''' <summary>
    ''' Matches the example program's default connection type, used when its first argument is
    ''' missing.
    ''' </summary>
    Public Function GetOpenRS232() As String
        Return "RS232"
    End Function

    ' Document types.
    Public Function GetDocTypeReceipt() As String
        ' Document types and the DoTran process types below reuse the digits 1 to 5, so only the
        ' field that carries a value tells which list it belongs to.
        Return "1"
    End Function
    Public Function GetDocTypeClosing() As String
        Return "2"
    End Function
    ''' <summary>Document type 3, also the EcrMode sent before every report.</summary>
    Public Function GetEcrDeviceToOptions() As String
        Return "3"
    End Function
    Public Function GetDocTypePromotion() As String
        Return "4"
    End Function
    Public Function GetDocTypeOpenSale() As String
        Return "5"
    End Function

    ' DoTran process types.
    Public Function GetSuccessfulTran() As String
        Return "1"
    End Function
    Public Function GetFinishActiveDocumentSuccessful() As String
        Return "2"
    End Function
    Public Function GetTranByIdType() As String
        Return "3"
    End Function
    Public Function GetRateTranType() As String
        Return "4"
    End Function
    Public Function GetAmountTranType() As String
        Return "5"
    End Function

    ' Batch record.
    Public Function getSeperatorBatchStarts() As String
        ' A batch record opens with this, puts the semicolon from getSeperatorBatchFields between
        ' fields and closes with the bracket below. Every field tag here is three characters with
        ' its = included, so a value starts at a field's fourth character.
        Return "["
    End Function
    Public Function getSeperatorBatchFields() As String
        Return ";"
    End Function
    Public Function getSeperatorBatchEnds() As String
        Return "]"
    End Function
    Public Function GetSingleBatchTran() As String
        Return "TT="
    End Function
    Public Function GetNormalSaleBatchTran() As String
        ' SALE and ADET are values, not tags, since they carry no =.
        Return "SALE"
    End Function
    Public Function GetDepartmentTag() As String
        Return "DP="
    End Function
    Public Function GetBarcodeField() As String
        Return "BC="
    End Function
    Public Function GetProductName() As String
        Return "PN="
    End Function
    Public Function GetPriceunit() As String
        Return "PU="
    End Function
    Public Function GetAdetqter() As String
        Return "ADET"
    End Function
    Public Function GetQuantityTag() As String
        Return "QT="
    End Function
    Public Function GetPriceOfProduct() As String
        Return "PR="
    End Function
    Public Function GetDiscountRate() As String
        Return "DR="
    End Function
    Public Function GetChargeRate() As String
        Return "CR="
    End Function
    Public Function GetProductTextTag() As String
        Return "TX="
    End Function
    Public Function getDepartmanTranCode() As String
        Return "DT="
    End Function
    Public Function GetOpenKeys() As String
        Return "OK="
    End Function
    Public Function GetReservedField() As String
        Return "RS="
    End Function

    ' List separators.
    Public Function getVatSeperator() As String
        ' The four list separators differ from one another and from the batch delimiters, so each
        ' level of a list can be split on its own character as long as no value contains it.
        Return "|"
    End Function
    Public Function GetUrunSeperator() As String
        Return "~"
    End Function
    Public Function GetDepartmentSeperator() As String
        Return "#"
    End Function
    Public Function getByteSeperator() As String
        Return ","
    End Function

    ' Reports.
    ''' <summary>The ReportType template; it carries the report number.</summary>
    Public Function GetSetElectronicJournalToOptions() As String
        ' A composite format placeholder, so String.Format with this and a report number of 7
        ' gives just 7.
        Return "{0}"
    End Function
    Public Function getOKCPrTranFormat() As String
        ' A .NET custom date format giving eight zero-padded digits: four for the year, then two
        ' each for month and day.
        Return "yyyyMMdd"
    End Function
    Public Function getStartTime() As String
        ' Read as hours, minutes and seconds, this and getEndTime span a whole day, from its first
        ' second to its last.
        Return "000000"
    End Function
    Public Function getEndTime() As String
        Return "235959"
    End Function

    ' Texts.
    Public Function GetErrorReportText() As String
        ' Ends in a space so that a code appended directly reads "code 5" rather than "code5".
        Return "Connection failed, code "
    End Function
    Public Function GetRegistrationOfCashRegister() As String
        ' Worded as a yes/no question, the form PosState.AskUser puts to the operator.
        Return "This cash register is not paired. Pair it with this point of sale now?"
    End Function
    Public Function GetRegistrationOkc() As String
        Return "The cash register was not paired."
    End Function
    Public Function GetCancelRequestedText() As String
        Return "Heartbeat cancelled."
    End Function
    Public Function GetCancelThread() As String
        Return "Register heartbeat"
    End Function
End Module
