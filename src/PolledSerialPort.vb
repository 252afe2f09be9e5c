''' <summary>
''' Mono's SerialPort never raises DataReceived. This port raises its own DataReceived from a
''' background thread that watches BytesToRead while the port is open.
''' </summary>
Public Class PolledSerialPort
    Inherits IO.Ports.SerialPort

    Public Shadows Event DataReceived As IO.Ports.SerialDataReceivedEventHandler

    Public Sub New(ByVal portName As String, ByVal baudRate As Integer, ByVal parity As IO.Ports.Parity, ByVal dataBits As Integer, ByVal stopBits As IO.Ports.StopBits)
        MyBase.New(portName, baudRate, parity, dataBits, stopBits)
    End Sub

    Public Shadows Sub Open()
        MyBase.Open()
        Dim Watcher As New Threading.Thread(AddressOf WatchBytesToRead)
        Watcher.IsBackground = True
        Watcher.Start()
    End Sub

    Private Sub WatchBytesToRead()
        Try
            While IsOpen
                If BytesToRead > 0 Then RaiseEvent DataReceived(Me, Nothing)
                Threading.Thread.Sleep(1)
            End While
        Catch ex As Exception
            'Intentionally blank, the port was closed while it was being read
        End Try
    End Sub
End Class
