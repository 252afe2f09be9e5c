''' <summary>
''' A stand-in for the display, which is a device: it answers Form1's download protocol from the
''' display's side over its end of the pty pair that stands in for the USB cable. It checks the
''' announced size against its firmware's limit, decodes the packets into the picture, writes that
''' picture as a 24-bit BMP file and prints the bytes it received and the picture's path.
''' Usage: mono Display.exe old|new (display end of the pty pair) (picture.bmp)
''' </summary>
Module Display

    Sub Main(ByVal args() As String)
        Dim MaxAllowedBytes As Integer = If(args(0) = "old", 11776, 28160)

        'The cable's driver entry, where Form1 looks for the port of the cable
        Using ParamsKey As RegistryKey = Registry.LocalMachine.CreateSubKey( _
          "SYSTEM\CurrentControlSet\Enum\FTDIBUS\VID_0403+PID_6001+DISPLAY\0000\Device Parameters")
            ParamsKey.SetValue("PortName", "/dev/ttyUSB0")
        End Using

        Dim Port As New SerialPort(args(1), 57600, Parity.None, 8, StopBits.One)
        Port.Open()
        Console.WriteLine("Display ready, " & args(0) & " firmware, at most " & MaxAllowedBytes & " bytes")
        While True
            'Wait for the start command, then answer a timeout if the program stops for 5 seconds
            Port.ReadTimeout = SerialPort.InfiniteTimeout
            If Port.ReadByte() = &HB Then
                Port.ReadTimeout = 5000
                Try
                    Download(Port, MaxAllowedBytes, args(2))
                Catch ex As TimeoutException
                    Reply(Port, &H21)
                End Try
            End If
        End While
    End Sub

    Sub Download(ByVal Port As SerialPort, ByVal MaxAllowedBytes As Integer, ByVal PicturePath As String)
        Reply(Port, &H16)

        'Width, height and the byte count, each high byte first
        Dim SizeData(5) As Byte
        For Index As Integer = 0 To 5
            SizeData(Index) = CByte(Port.ReadByte())
        Next
        Dim Width As Integer = SizeData(0) * 256 + SizeData(1)
        Dim Height As Integer = SizeData(2) * 256 + SizeData(3)
        Dim TotalBytes As Integer = SizeData(4) * 256 + SizeData(5)
        If TotalBytes > MaxAllowedBytes Or TotalBytes < 5 Or Width > 310 Or Height > 240 Then
            Reply(Port, &H2C)
            Exit Sub
        End If
        Reply(Port, &H16)

        'The packets are bytes 4 to TotalBytes - 1; the first one is acknowledged on its own
        Dim Packets(TotalBytes - 5) As Byte
        Packets(0) = CByte(Port.ReadByte())
        Reply(Port, &H16)
        For Index As Integer = 1 To TotalBytes - 5
            Packets(Index) = CByte(Port.ReadByte())
        Next
        Console.WriteLine("Received: " & BitConverter.ToString(SizeData).Replace("-", " ") & " " & BitConverter.ToString(Packets).Replace("-", " "))

        Dim Picture As Bitmap = Decode(Packets, Width, Height)
        If Picture Is Nothing Then
            Reply(Port, &H37)
            Exit Sub
        End If
        Picture.Save(PicturePath, Imaging.ImageFormat.Bmp)
        Picture.Dispose()
        Console.WriteLine("Picture written to " & PicturePath)
        Reply(Port, &H16)

        If Port.ReadByte() = &H42 Then Reply(Port, &H4D)
    End Sub

    ''' <summary>
    ''' A header below &H80 is followed by that many points, a header &H80 + n by one point that
    ''' repeats n times, and a 0 ends the stream. Points fill the rows from the bottom row up, each
    ''' left to right. Nothing is returned when the points and the picture's size disagree.
    ''' </summary>
    Function Decode(ByVal Packets() As Byte, ByVal Width As Integer, ByVal Height As Integer) As Bitmap
        Dim Picture As New Bitmap(Width, Height, Imaging.PixelFormat.Format24bppRgb)
        Dim Index As Integer = 0
        Dim PointIndex As Integer = 0
        While Index < Packets.Length - 1 AndAlso Packets(Index) <> 0
            Dim Header As Integer = Packets(Index)
            For Count As Integer = 0 To (Header And &H7F) - 1
                Dim Offset As Integer = Index + 1 + If(Header >= &H80, 0, 2 * Count)
                If Offset + 1 >= Packets.Length Or PointIndex >= Width * Height Then Return Nothing
                Dim Point As Integer = Packets(Offset) * 256 + Packets(Offset + 1)
                'Red in bits 15-12, green in bits 11-7, blue in bits 6-3
                Picture.SetPixel(PointIndex Mod Width, Height - 1 - PointIndex \ Width, _
                    Color.FromArgb((Point >> 12) << 4, ((Point >> 7) And 31) << 3, ((Point >> 3) And 15) << 4))
                PointIndex = PointIndex + 1
            Next
            Index = Index + If(Header >= &H80, 3, 1 + 2 * (Header And &H7F))
        End While
        If Index <> Packets.Length - 1 OrElse Packets(Index) <> 0 OrElse PointIndex <> Width * Height Then Return Nothing
        Return Picture
    End Function

    Sub Reply(ByVal Port As SerialPort, ByVal Answer As Byte)
        Port.Write(New Byte() {Answer}, 0, 1)
    End Sub

End Module
