' Stand-in for the Core server: a console program that hosts the CoreService over net.tcp.
' Command line: CoreServer.exe DataFile [Address]; it runs until the process is ended.
Imports System.Threading

Namespace CoreServer

    Public Module Program
        Public Const DefaultAddress As String = "net.tcp://localhost:8523/RenroVo/Core"

        Public Function Main(args As String()) As Integer
            If args.Length < 1 Then
                Console.WriteLine("Usage: CoreServer.exe DataFile [Address]   (default address {0})", DefaultAddress)
                Return 1
            End If
            Dim address As String = If(args.Length > 1, args(1), DefaultAddress)
            Dim host = CoreService.CreateHost(New CoreService(args(0)), address)
            host.Open()
            Console.WriteLine("Core stand-in listening on {0}", address)
            Thread.Sleep(Timeout.Infinite)
            Return 0
        End Function
    End Module

End Namespace
