' Stand-in for the RenleTro.Communications library: a serial line (here the barcode repeater's)
' over System.IO.Ports.SerialPort. Send writes the text followed by CR LF, so a peer that reads
' lines gets one line per Send.
Imports System.IO
Imports System.IO.Ports

Namespace RenleTro.Communications

    Public Class SerialConnection
        Implements IDisposable

        Private ReadOnly mPort As SerialPort
        ' Mono's SerialPort cannot open a pseudo terminal (it fails setting the DTR line, which a
        ' pty lacks: mono/mono#21203), so an existing device path that SerialPort refuses is
        ' written as a plain file instead.
        Private mDevice As FileStream

        ''' <summary>
        ''' PortName is a COM name on Windows or a device path (/dev/ttyS0, a pty link) on Mono.
        ''' </summary>
        Public Sub New(PortName As String, BaudRate As Integer, Parity As Parity, DataBits As Integer, StopBits As StopBits)
            mPort = New SerialPort(PortName, BaudRate, Parity, DataBits, StopBits) With {.NewLine = vbCrLf}
        End Sub

        Public ReadOnly Property IsConnected As Boolean
            Get
                Return mPort.IsOpen OrElse mDevice IsNot Nothing
            End Get
        End Property

        Public Sub Connect()
            If IsConnected Then Return
            Try
                mPort.Open()
            Catch ex As IOException When File.Exists(mPort.PortName)
                mDevice = New FileStream(mPort.PortName, FileMode.Open, FileAccess.Write)
            End Try
        End Sub

        Public Sub Disconnect()
            If mDevice IsNot Nothing Then mDevice.Dispose()
            mDevice = Nothing
            If mPort.IsOpen Then mPort.Close()
        End Sub

        ''' <summary>
        ''' Writes Text and a CR LF terminator.
        ''' </summary>
        Public Sub Send(Text As String)
            If mDevice Is Nothing Then
                mPort.WriteLine(Text)
            Else
                Dim bytes = mPort.Encoding.GetBytes(Text & mPort.NewLine)
                mDevice.Write(bytes, 0, bytes.Length)
                mDevice.Flush()
            End If
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Disconnect()
            mPort.Dispose()
        End Sub
    End Class

End Namespace
