''' <summary>
''' State the driver keeps between calls: the last Z and receipt numbers, the departments read by
''' LoadDepartments, and the helpers that TerminalService shares.
''' </summary>
Public Module PosState
    ''' <summary>One department as LoadDepartments fills it.</summary>
    Public Structure Department
        Public kdvorani As Integer
        Public kdvid As Integer
        Public isim As String
        Public limit As Integer
        Public yemek As Boolean
    End Structure

    Public zno As Integer
    Public fisno As Integer
    Public deps() As Department

    ''' <summary>The first length bytes as uppercase hex, two characters a byte.</summary>
    Public Function byte2string(ByVal bytes As Byte(), ByVal length As Integer) As String
        Return BitConverter.ToString(bytes, 0, length).Replace("-", "")
    End Function

    ''' <summary>Asks the operator a Yes/No question.</summary>
    Public Function AskUser(ByVal prompt As String) As MsgBoxResult
        Return MsgBox(prompt, MsgBoxStyle.YesNo Or MsgBoxStyle.Question)
    End Function
End Module
