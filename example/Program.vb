''' <summary>
''' A front end's part of one sale: connect, log in, sell, discount, pay by card, X and Z report.
''' Arguments: the connection type (RS232 or TCPIP) and the serial port or server address.
''' </summary>
Module Program
    Private terminal As New TerminalService()

    Sub Main(ByVal args As String())
        Dim kind As String = If(args.Length > 0, args(0), "RS232")
        Dim address As String = If(args.Length > 1, args(1), "COM1")
        Show("Connect", terminal.ConnectTerminal(kind, address, "", "", ""))
        Show("Log in", terminal.LoginCashier("1", "1234"))
        Show("Open receipt", terminal.OpenDocument())
        Show("Sell one item", terminal.SendBatchTransaction("Bread", "", "1", "1", "12.50", "0", "", "", ""))
        terminal.AddProductItem("Milk", "", "2", "1", "3.00", "0", "", "")
        terminal.AddProductItem("Water", "", "1", "2", "4.25", "0", "", "")
        Show("Sell a basket of two", terminal.SendProductBatch())
        Show("Discount of 1.00", terminal.SetTransactionAmount("1.00", ""))
        Show("Subtotal", terminal.ProcessTransaction())
        Show("Pay 21.75 by card and close", terminal.PayWithCard("CARD", "", "", "21.75", "", "", "", ""))
        Show("X report", terminal.PrintXReport())
        Show("Z report", terminal.PrintZReport())
    End Sub

    Private Sub Show(ByVal job As String, ByVal result As String)
        Console.WriteLine("{0}: {1} (Z {2}, receipt {3})", job, result, terminal.GetLastZNum(), terminal.GetLastFisNum())
    End Sub
End Module
