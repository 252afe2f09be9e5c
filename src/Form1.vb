Imports System.IO
Imports System.IO.Ports
Imports Microsoft.Win32

''' <summary>
''' This single form checks a BMP and compresses it into CompressedRGB454Data, then sends it over
''' the USB serial cable. The two button handlers share state through the fields below.
''' </summary>
Public Class Form1

    ''' <summary>
    ''' This is set by COMPort_DataReceived on the serial port's event thread and polled by the
    ''' download wait loops.
    ''' </summary>
    Dim SmartTouchDataReceived As Boolean
    ''' <summary>
    ''' This holds 74401 bytes, where 74400 is 310 × 240. It is filled by Button_ChooseFile_Click
    ''' and read by Button_StartDownload_Click.
    ''' </summary>
    Dim CompressedRGB454Data(74400) As Byte
    Dim SmartTouchReceivedByte As Byte
    ''' <summary>
    ''' This includes the four size bytes and the end byte, and is set only when a file is
    ''' compressed.
    ''' </summary>
    Dim TotalCompressedRGBBytes As Integer
    Dim MaxAllowedBytes As Integer

    Private WithEvents SmartTouchCOMPort As PolledSerialPort

#If SMARTTOUCH = 1 Then
    Dim DisplayName As String = "Smart"
#Else
    Dim DisplayName As String = "Easy"
#End If

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If DisplayName = "Smart" Then
            ' If compiler "-D:SMARTTOUCH=1" option is true, then set up for SmartTouch
            Me.Text = "SmartTouch Downloader V3.1"
            RadioButton_FirmwareOld.Text = "A20 or older"
            RadioButton_FirmwareNew.Text = "A21 or newer"
            ' This matches the New option checked below. Setting Checked to the value it already
            ' has raises no CheckedChanged, so the handler does not set the limit here.
            MaxAllowedBytes = 28160
            RadioButton_FirmwareOld.Checked = False
            RadioButton_FirmwareNew.Checked = True
        Else
            ' If compiler "-D:SMARTTOUCH=1" option is false, then set up for EasyTouch
            Me.Text = "EasyTouch Downloader V3.1"
            RadioButton_FirmwareOld.Text = "N04 or older"
            RadioButton_FirmwareNew.Text = "N05/B02 or newer"
            ' This is the same limit as the SmartTouch branch, set here for the same reason.
            MaxAllowedBytes = 28160
            RadioButton_FirmwareOld.Checked = False
            RadioButton_FirmwareNew.Checked = True
        End If

    End Sub

    Private Sub Button_StartDownload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_StartDownload.Click
        Dim COMPortList As List(Of String) = New List(Of String)

        Dim index As Integer
        Dim ErrorMessage As String = ""
        Dim TimeOut As Date
        Dim TxBuf(0 To 2) As Byte
        Dim DisplayCOMPort As String
        Dim DisplayCOMPortFoundFlag As Boolean
        Dim SearchFTDI As String

        'Close any previously open Smart Touch COM Port
        Try
            ' On the first download SmartTouchCOMPort is still Nothing, so IsOpen throws and the
            ' empty Catch absorbs it.
            If SmartTouchCOMPort.IsOpen = True Then SmartTouchCOMPort.Close()
        Catch ex As Exception
            'Intentionally blank, ignore any errors while closing Smart Touch COM Port
        End Try

        'Prepare on screen download controls for start
        Button_StartDownload.Enabled = False
        ErrorMessage = ""
        Label_DownloadStatus.Text = "In Progress"
        Label_DownloadStatus.BackColor = Color.LightBlue
        Label_DownloadStatus.ForeColor = SystemColors.ControlText
        TextBox_Status.Text = "Looking for " & DisplayName & "Touch USB Download Cable..."
        ' The handler blocks the UI thread until it returns, so Refresh is needed for each status
        ' text to appear.
        Me.Refresh()
        Threading.Thread.Sleep(750)

        'Read SerialPorts from the Windows Registry to find the correct SerialPort number
        DisplayCOMPortFoundFlag = False
        DisplayCOMPort = ""

        'Let's build our SearchFTDI variable
        SearchFTDI = String.Format( _
          "VID_{0}.PID_{1}", "0403", "6001")

        'Get the key corresponding to FTDIBUS
        Dim Driver As RegistryKey
        Dim DriverKey As RegistryKey
        Dim DeviceKey As RegistryKey
        Dim ParamsKey As RegistryKey

        ' Device instance names under FTDIBUS are matched as a regular expression with case
        ' ignored, so the "." in "VID_0403.PID_6001" accepts any single character. If the key is
        ' missing, no port is found and the download aborts.
        Driver = Registry.LocalMachine.OpenSubKey( _
           "SYSTEM\\CurrentControlSet\\Enum\\FTDIBUS", False)

        'Check if we actually found the key or not
        If Not IsNothing(Driver) Then

            'Let's create our regular expression object
            Dim re As New System.Text.RegularExpressions.Regex(SearchFTDI, _
               System.Text.RegularExpressions.RegexOptions.IgnoreCase)

            'Loop through the SubKeys of Driver
            For Each DriverKeyStr As String In Driver.GetSubKeyNames

                'Check if our REGEX finds a match
                If re.Match(DriverKeyStr).Success Then

                    'Open the FTDIBUS key
                    DriverKey = Driver.OpenSubKey(DriverKeyStr)

                    'Loop through the SubKeys of DriverKey
                    For Each DeviceKeyStr As String In DriverKey.GetSubKeyNames

                        'Open the actual Device key
                        DeviceKey = DriverKey.OpenSubKey(DeviceKeyStr)

                        'Open that key's parameters
                        ParamsKey = DeviceKey.OpenSubKey("Device Parameters")

                        'Add value of parameters key "PortName" to list
                        COMPortList.Add(ParamsKey.GetValue("PortName").ToString)
                        ParamsKey.Close()
                        DeviceKey.Close()

                    Next
                    DriverKey.Close()
                End If
            Next
            Driver.Close()

            'Check if SerialPort Names are really available
            For Each TmpDisplayCOMPort As String In SerialPort.GetPortNames()
                ' A port is kept only if it is listed under FTDIBUS and also exists now, so
                ' registry entries for unplugged cables drop out. When several ports match, the
                ' last one GetPortNames returns is used.
                If COMPortList.Contains(TmpDisplayCOMPort) Then
                    DisplayCOMPortFoundFlag = True
                    DisplayCOMPort = TmpDisplayCOMPort
                End If
            Next
        End If

        'Abort if we can't find USB Download Cable COM Port
        If DisplayCOMPortFoundFlag = False Then
            TextBox_Status.Text = DisplayName & "Touch USB Download Cable Not Found"
            Me.Refresh()
            Label_DownloadStatus.Text = "Failed"
            Label_DownloadStatus.BackColor = Color.Red
            Label_DownloadStatus.ForeColor = Color.White
            MsgBox("Cannot find " & DisplayName & "Touch USB Download Cable", MsgBoxStyle.Critical, "USB Cable Not Plugged In")
            Button_StartDownload.Enabled = True
            Exit Sub
        End If

        'Display USB Download Cable is found
        TextBox_Status.Text = DisplayName & "Touch USB Download Cable Found!"
        Me.Refresh()
        Threading.Thread.Sleep(750)

        'Open SerialPort for Communication
        TextBox_Status.Text = "Opening Communication to " & DisplayName & "Touch..."
        Me.Refresh()
        Threading.Thread.Sleep(750)

        'Setup Smart Touch COM Port for Download
        Me.SmartTouchCOMPort = New PolledSerialPort(DisplayCOMPort, 57600, System.IO.Ports.Parity.None, 8, System.IO.Ports.StopBits.One)

        'Open Smart Touch COM Port, which fails when another program holds it or the cable was unplugged
        Try
            SmartTouchCOMPort.Open()
        Catch ex As Exception
            ErrorMessage = "Communication to " & DisplayName & "Touch Could Not Be Opened: " & ex.Message
            GoTo Error_Messaging
        End Try

        'Empty the buffer of the SerialPort object
        SmartTouchCOMPort.DiscardInBuffer()

        'Set progress bar maximum to the total number of bytes
        ProgressBar_Download.Maximum = TotalCompressedRGBBytes

        'Transmit Start Command to Smart Touch
        TextBox_Status.Text = "Transmitting Start Command to " & DisplayName & "Touch..."
        Me.Refresh()
        Threading.Thread.Sleep(750)
        ' The flag is cleared before writing so that an earlier reply cannot pass as this step's
        ' acknowledge.
        SmartTouchDataReceived = False
        TxBuf(0) = &HB
        SmartTouchCOMPort.Write(TxBuf, 0, 1)

        'Wait for Smart Touch to Acknowledge Start Command
        TextBox_Status.Text = "Waiting for " & DisplayName & "Touch to Acknowledge..."
        Me.Refresh()

        'Wait 750 milliseconds, thread sleep before performing delay in code
        Threading.Thread.Sleep(750)
        ' The wait lasts 5 seconds by the UTC clock, so midnight cannot stretch it. The loop spins
        ' on the UI thread while DataReceived, raised on another thread, sets SmartTouchDataReceived.
        TimeOut = Date.UtcNow.AddSeconds(5)
        While SmartTouchDataReceived = False And (Date.UtcNow < TimeOut)
        End While

        'Check if Smart Touch Responded with Acknowledge
        If SmartTouchDataReceived = False Or SmartTouchReceivedByte <> &H16 Then
            'Failed, Didn't receive an Acknowledge
            ErrorMessage = "Acknowledge from " & DisplayName & "Touch Not Received within 5 seconds"
            GoTo Error_Messaging
        End If

        'Received Acknowledge proceed to transmitting graphic size data to Smart Touch
        TextBox_Status.Text = "Transmitting graphic size data to " & DisplayName & "Touch..."
        Me.Refresh()
        Threading.Thread.Sleep(750)

        'Transmit total number compressed RGB bytes to download
        SmartTouchDataReceived = False
        ' The byte count goes high byte first and includes the four size bytes and the end byte,
        ' so 28160 gives 110, 0. The size limit keeps it below 65536, so each half fits in a byte.
        TxBuf(0) = TotalCompressedRGBBytes >> 8
        TxBuf(1) = TotalCompressedRGBBytes And 255
        ' The four width and height bytes go out before the byte count, in that order.
        SmartTouchCOMPort.Write(CompressedRGB454Data, 0, 4)
        SmartTouchCOMPort.Write(TxBuf, 0, 2)

        'Fix weirdness... second time around, progress bar doesn't turn green unless increased slightly??
        ProgressBar_Download.Value = 4

        'Wait for Smart Touch to Acknowledge Transfer of Compressed RGB Bytes Count
        TextBox_Status.Text = "Waiting for " & DisplayName & "Touch to Acknowledge..."
        Me.Refresh()

        'Wait 750 milliseconds, thread sleep before performing delay in code
        Threading.Thread.Sleep(750)
        TimeOut = Date.UtcNow.AddSeconds(5)
        While SmartTouchDataReceived = False And (Date.UtcNow < TimeOut)
        End While

        'Check if Smart Touch is still functioning at this point
        If SmartTouchDataReceived = True Then
            'Check if total number compressed RGB bytes was correctly decoded
            If SmartTouchReceivedByte = &H21 Then
                'Returned timeout error
                ErrorMessage = "Timeout Error Received from " & DisplayName & "Touch"
                GoTo Error_Messaging
            ElseIf SmartTouchReceivedByte = &H2C Then
                'Returned Compressed Image RGB Data Size Error
                ErrorMessage = "Graphics Size Error Received from " & DisplayName & "Touch"
                GoTo Error_Messaging
            ElseIf SmartTouchReceivedByte <> &H16 Then
                'Returned unknown error code.
                ErrorMessage = "Unknown Error Received from " & DisplayName & "Touch"
                GoTo Error_Messaging
            End If
        Else
            'Failed, Didn't receive an Acknowledge
            ErrorMessage = "Acknowledge from " & DisplayName & "Touch Not Received within 5 seconds"
            GoTo Error_Messaging
        End If

        'Received Acknowledge proceed to transmitting the compressed data stream
        TextBox_Status.Text = "Transmitting all graphics data to " & DisplayName & "Touch..."
        Me.Refresh()
        Threading.Thread.Sleep(750)

        'Start to transmit the Compressed Image Data to Smart Touch
        SmartTouchDataReceived = False
        ' Bytes 0-3 were already sent, so streaming starts at 4. Each byte is written on its own
        ' and the flag is checked after it, so an error byte from the device stops the transfer at
        ' the next byte.
        For index = 4 To TotalCompressedRGBBytes - 1
            SmartTouchCOMPort.Write(CompressedRGB454Data, index, 1)

            'Wait for Smart Touch to Acknowledge the 4th Byte (Image Width MSB) Transfers
            If index = 4 Then
                'Wait up to 5 seconds for the acknowledge
                TimeOut = Date.UtcNow.AddSeconds(5)
                ' Only byte 4 waits for an acknowledge; the rest stream without one unless the
                ' device reports an error.
                While SmartTouchDataReceived = False And (Date.UtcNow < TimeOut)
                End While

                'Check if Smart Touch is still functioning at this point
                If SmartTouchDataReceived = False Or SmartTouchReceivedByte <> &H16 Then
                    'Failed, Didn't receive an Acknowledge
                    ErrorMessage = "Acknowledge from " & DisplayName & "Touch Not Received within 5 seconds"
                    GoTo Error_Messaging
                Else
                    ' Clearing here keeps this acknowledge from being read as an error by the
                    ' check below.
                    SmartTouchDataReceived = False
                End If
            End If

            ' Maximum was set to TotalCompressedRGBBytes and index never exceeds
            ' TotalCompressedRGBBytes - 1, so the value stays in range.
            ProgressBar_Download.Value = index

            'Check if Smart Touch returned an error message
            If SmartTouchDataReceived = True Then
                'Check if Smart Touch Responded with Time Out Error
                If SmartTouchReceivedByte = &H21 Then
                    'Returned timeout error
                    ErrorMessage = "Timeout Error Received from " & DisplayName & "Touch during Download"
                    GoTo Error_Messaging
                ElseIf SmartTouchReceivedByte = &H37 Then
                    'Returned data overrun error
                    ErrorMessage = "Data Overrun Error Received from " & DisplayName & "Touch during Download"
                    GoTo Error_Messaging
                Else
                    'Returned unknown error code.
                    ErrorMessage = "Unknown Error Received from " & DisplayName & "Touch during Download"
                    GoTo Error_Messaging
                End If
            End If
        Next index

        'Wait for Smart Touch to give final Acknowledge
        TextBox_Status.Text = "Waiting for " & DisplayName & "Touch to Acknowledge..."
        Me.Refresh()

        'Wait 750 milliseconds, thread sleep before performing delay in code
        Threading.Thread.Sleep(750)
        TimeOut = Date.UtcNow.AddSeconds(5)
        While SmartTouchDataReceived = False And (Date.UtcNow < TimeOut)
        End While

        'Check if Smart Touch is still functioning at this point
        If SmartTouchDataReceived = True Then
            'Check if Smart Touch Responded with Time Out Error
            If SmartTouchReceivedByte = &H21 Then
                'Returned timeout error
                ErrorMessage = "Timeout Error Received from " & DisplayName & "Touch during Download"
                GoTo Error_Messaging
            ElseIf SmartTouchReceivedByte = &H37 Then
                'Returned data overrun error
                ErrorMessage = "Data Overrun Error Received from " & DisplayName & "Touch during Download"
                GoTo Error_Messaging
            ElseIf SmartTouchReceivedByte <> &H16 Then
                'Returned unknown error code.
                ErrorMessage = "Unknown Error Received from " & DisplayName & "Touch during Download"
                GoTo Error_Messaging
            End If
        Else
            'Failed, Didn't receive an Acknowledge
            ErrorMessage = "Acknowledge from " & DisplayName & "Touch Not Received within 5 seconds"
            GoTo Error_Messaging
        End If

        'Transmit Download Complete Confirmation to Smart Touch
        TextBox_Status.Text = "Transmitting Completion Confirmation to " & DisplayName & "Touch..."
        Me.Refresh()
        Threading.Thread.Sleep(750)
        SmartTouchDataReceived = False
        ' &H42 closes the session. Only a reply of &H4D counts as success; anything else falls
        ' through to Error_Messaging.
        TxBuf(0) = &H42
        SmartTouchCOMPort.Write(TxBuf, 0, 1)

        'Wait for Smart Touch to Acknowledge Completion Confirmation
        TextBox_Status.Text = "Waiting for " & DisplayName & "Touch Success Confirmation..."
        Me.Refresh()

        'Wait 750 milliseconds, thread sleep before performing delay in code
        Threading.Thread.Sleep(750)
        TimeOut = Date.UtcNow.AddSeconds(5)
        While SmartTouchDataReceived = False And (Date.UtcNow < TimeOut)
        End While

        'Check if Smart Touch Responded with Confirmation Acknowledge
        If SmartTouchDataReceived = False Or SmartTouchReceivedByte <> &H4D Then
            'Failed, Didn't hear back an acknowledge
            ErrorMessage = "Success Confirmation from " & DisplayName & "Touch Not Received within 5 seconds"
        Else
            'Success, DOWNLOAD COMPLETE
            SmartTouchCOMPort.Close()
            TextBox_Status.Text = "Download to " & DisplayName & "Touch Successful!"
            Label_DownloadStatus.Text = "Completed"
            Label_DownloadStatus.BackColor = Color.LightGreen
            Label_DownloadStatus.ForeColor = SystemColors.ControlText
            Me.Refresh()
            GoTo Cleanup_Code
        End If

' This is reached by GoTo from every failed step, and by falling through when the completion reply
' is wrong.
Error_Messaging:
        'Failure has occured, DOWNLOAD is incomplete
        SmartTouchCOMPort.Close()
        TextBox_Status.Text = ErrorMessage
        Label_DownloadStatus.Text = "Failed"
        Label_DownloadStatus.BackColor = Color.Red
        Label_DownloadStatus.ForeColor = Color.White
        Me.Refresh()
        MsgBox(ErrorMessage, MsgBoxStyle.Critical, DisplayName & "Touch Communication Error")

' This runs after both success and failure, so the button is always re-enabled and the bar reset.
Cleanup_Code:
        Button_StartDownload.Enabled = True
        ProgressBar_Download.Value = 0
    End Sub

    ''' <summary>
    ''' SerialPort raises DataReceived on a thread-pool thread, not the UI thread. This handler only
    ''' writes the two fields and touches no controls.
    ''' </summary>
    Private Sub COMPort_DataReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles SmartTouchCOMPort.DataReceived
        'Input data from the SerialPort
        If SmartTouchCOMPort.IsOpen = True Then
            'If there are more than 0 bytes in the Buffer, read each byte one at a time
            While SmartTouchCOMPort.BytesToRead > 0
                'Read a byte from the serialport
                SmartTouchReceivedByte = CByte(SmartTouchCOMPort.ReadByte)
            End While
            ' Only the last byte of a burst is kept in SmartTouchReceivedByte, and the flag is set
            ' only after the buffer is drained.
            SmartTouchDataReceived = True
        End If
    End Sub

    Private Sub Button_ChooseFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_ChooseFile.Click
        Dim BitPerPixel As Byte
        ' This has room for 310 × 240 points, the largest image the width and height checks
        ' accept.
        Dim CompressedRGB565Data(74400) As UInt16
        Dim IndexRGB565Data As Integer
        Dim Red As UInt16
        Dim Green As UInt16
        Dim Blue As UInt16
        Dim ErrorMessage As String = ""
        Dim GoodFlag As Boolean
        Dim fd As OpenFileDialog
        Dim XPos As Integer
        Dim YPos As Integer
        Dim CompressedRGBIndex As Integer
        Dim SubIndex As Integer

        'Read BMP File and Check if File can be downloaded
        fd = New OpenFileDialog()
        fd.Filter = "BMP Files (*.bmp)|*.bmp"
        fd.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        ' Cancelling the dialog changes nothing: the labels, the data and the Download button keep
        ' their previous state.
        If fd.ShowDialog() = Windows.Forms.DialogResult.OK Then
            'BMP File Exists, Start checking properties of the file
            GoodFlag = True

            'Clear all statistic outputs before processing new bmp file
            Label_Width.Text = " ---"
            Label_Height.Text = " ---"
            Label_BitDepth.Text = " ---"
            Label_UncompressedBytes.Text = " ---"
            Label_CompressedBytes.Text = " ---"
            Label_FileStatus.Text = "Reading"
            Label_DownloadStatus.Text = " ---"
            Label_FileStatus.BackColor = Color.LightBlue
            Label_FileStatus.ForeColor = SystemColors.ControlText
            Label_DownloadStatus.BackColor = SystemColors.Control
            Label_DownloadStatus.ForeColor = SystemColors.ControlText

            'Disable the download button until checking is completed
            Button_StartDownload.Enabled = False

            TextBox_Status.Text = "Reading BMP File Properties..."
            TextBox_BMPFile.Text = Path.GetFileName(fd.FileName)
            Me.Refresh()
            Threading.Thread.Sleep(750)

            'Load specified bitmap file
            Dim aBitmap As New Bitmap(fd.FileName)

            'Image Width
            Label_Width.Text = aBitmap.Width.ToString

            'Image Height
            Label_Height.Text = aBitmap.Height.ToString

            'Bits Per Pixel in this bitmap
            BitPerPixel = Convert.ToInt32(Mid(aBitmap.PixelFormat.ToString, 7, aBitmap.PixelFormat.ToString.IndexOf("bpp") - 6))
            ' BitPerPixel comes from the PixelFormat name: for "Format24bppRgb" the text between
            ' "Format" and "bpp" is "24".
            Label_BitDepth.Text = BitPerPixel.ToString

            'Number of bytes in uncompressed original bitmap
            Dim ImageSize As Integer = aBitmap.Width * aBitmap.Height
            ' A 310 × 240 image at 24 bits shows 223200 here.
            Label_UncompressedBytes.Text = ((ImageSize * BitPerPixel) / 8).ToString

            'Is the BPP (Bits per pixel) equal to 24?
            If BitPerPixel <> 24 Then
                GoodFlag = False
                ErrorMessage = "BMP file is not 24 bit"
            End If

            'Is the BMP file's height greater than 240 pixels?
            If aBitmap.Height > 240 Then
                GoodFlag = False
                ErrorMessage = "BMP file pixel height > 240 pixels"
            End If

            'Is the BMP file's width greater than 310 pixels?
            If aBitmap.Width > 310 Then
                GoodFlag = False
                ErrorMessage = "BMP file pixel width > 310 pixels"
            End If

            'Are any of the BMP file's properties deemed unfit
            If GoodFlag = False Then
                Label_FileStatus.Text = "Rejected"
                Label_FileStatus.BackColor = Color.Red
                Label_FileStatus.ForeColor = Color.White
                MsgBox(ErrorMessage, MsgBoxStyle.Critical, "BMP File Rejected")
                TextBox_Status.Text = "Press button to choose your BMP file."
                aBitmap.Dispose()
                Exit Sub
            End If

            'Read in the BMP graphic's RGB data into a compressed local array in RGB565 format.
            TextBox_Status.Text = "Reading BMP File RGB Data..."
            Me.Refresh()
            Threading.Thread.Sleep(750)

            'Read the Bitmap file's individual pixel data into a 16 bit data stream
            IndexRGB565Data = 0

            'Bitmap read sequence starts at lower left hand corner, reads from left to right, continues onto next row.
            For YPos = aBitmap.Height - 1 To 0 Step -1
                ' Each pixel is packed with red in bits 15-12, green in bits 11-7 and blue in bits
                ' 6-3, and the +7 always sets the low three bits. White (255,255,255) gives 61440
                ' + 3968 + 120 + 7 = 65535, and black gives 7.
                For XPos = 0 To aBitmap.Width - 1

                    'Demoted the 24 bit color down to 16 bit color and put result into an array
                    'Shift the Red byte right to 4 bits and stick into upper 4 bits of UInt16
                    Red = aBitmap.GetPixel(XPos, YPos).R >> 4

                    'Shift the Green byte right to 5 bits and stick into next 5 bits of UInt16
                    Green = aBitmap.GetPixel(XPos, YPos).G >> 3

                    'Shift the Blue byte right to 4 bits and stick into next 4 bits of UInt16
                    Blue = aBitmap.GetPixel(XPos, YPos).B >> 4

                    'Concatonate all three demoted color values in to single UInt16 variable.
                    CompressedRGB565Data(IndexRGB565Data) = ((Red << 12) + (Green << 7) + (Blue << 3)) + 7

                    'Increment the Compressed Array's Index by 1 UInt16 values (16 bits).
                    IndexRGB565Data = IndexRGB565Data + 1
                Next XPos
            Next YPos

            'Compress the RGB565 Data and put the Compressed data into the "CompressedRGB454Data" array.
            'Any sequence of identical RGB565 data points in a row is encoded as a repetitive
            'sequence using instructions of %10xxxxxx, all other data as a non-repetitive
            'sequence using instructions of %00xxxxxx.  "CompressedRGB565Data" was loaded above and
            'is analyzed to see if any identical left and right RGB565 data neighbors exist.
            'This allows for immediate recognition of potentially long repetitive sequences
            'that can be encoded.
            'RGB565 Format is: Red(4MSB), Green(5MSB), Blue(4MSB)
            TextBox_Status.Text = "Compressing BMP RGB Data..."
            Me.Refresh()
            Threading.Thread.Sleep(750)
            ' Each point gets one flag: 0 means no equal neighbour, 1 the right one only, 2 the
            ' left one only, and 3 both, which marks a point inside a run of at least three.
            Dim SameDataFlag(0 To ImageSize) As Byte
            Dim CompressedFlag As Boolean
            Dim UnCompressedFlag As Boolean
            Dim CompressedDoneFlag As Boolean
            Dim UnCompressedDoneFlag As Boolean
            Dim MaxBytesInPacket As Integer
            Dim CompressedStartIndex As Integer
            Dim CompressedLastIndex As Integer
            Dim UnCompressedStartIndex As Integer
            Dim UnCompressedLastIndex As Integer
            Dim Index As Integer
            Dim BytesInPacket As Integer
            Dim PacketByteCount As Integer
            Dim SequenceIndex As Integer
            Dim CompressedDataByteCount As Integer

            'Pre-analyze graphic data by testing every point's left and right neighbors for
            'the same color.  This information is added together and then used to compress the
            'graphic into the array "CompressedRGB454Data".
            For IndexRGB565Data = 0 To ImageSize - 1

                'Clear flag array to 0 before determining if any flags need to be set
                SameDataFlag(IndexRGB565Data) = 0

                'If this is not the last point then check the right neighbor for a match
                If IndexRGB565Data < ImageSize - 1 Then
                    If CompressedRGB565Data(IndexRGB565Data) = CompressedRGB565Data(IndexRGB565Data + 1) Then
                        SameDataFlag(IndexRGB565Data) = SameDataFlag(IndexRGB565Data) + 1
                    End If
                End If

                'If this is not the first point then check the left neighbor for a match
                If IndexRGB565Data > 0 Then
                    If CompressedRGB565Data(IndexRGB565Data) = CompressedRGB565Data(IndexRGB565Data - 1) Then
                        SameDataFlag(IndexRGB565Data) = SameDataFlag(IndexRGB565Data) + 2
                    End If
                End If
            Next IndexRGB565Data

            UnCompressedDoneFlag = False
            UnCompressedFlag = False
            CompressedDoneFlag = False
            CompressedFlag = False
            ' Point counts per packet range from 1 to 127, so the count fits below bit 7. A repeat
            ' header is &H80 plus the count, and a literal header is the count alone.
            MaxBytesInPacket = &H7F
            CompressedStartIndex = 0
            CompressedLastIndex = 0
            UnCompressedStartIndex = 0
            UnCompressedLastIndex = 0
            CompressedDataByteCount = 0
            IndexRGB565Data = 0

            ' Bytes 0-3 hold width then height, high byte first, so 310 × 240 gives 1, 54, 0, 240.
            ' The download sends these four on their own before the packet stream.
            CompressedRGB454Data(0) = aBitmap.Width >> 8
            CompressedRGB454Data(1) = aBitmap.Width And 255
            CompressedRGB454Data(2) = aBitmap.Height >> 8
            CompressedRGB454Data(3) = aBitmap.Height And 255
            CompressedRGBIndex = 4
            ' A run of three or more equal points becomes a repeat packet, while a lone pair of
            ' equal points stays in a literal sequence. At most one of CompressedFlag and
            ' UnCompressedFlag is set at a time. A sequence is written only in the iteration where
            ' it closes, so packets come out in pixel order.
            While IndexRGB565Data <= ImageSize - 1

                'If only the right neighbor is the same
                If SameDataFlag(IndexRGB565Data) = 1 Then

                    'If the next point has both neighbors the same, a repetitive sequence starts here
                    If SameDataFlag(IndexRGB565Data + 1) = 3 Then

                        'Note the start of the repetitive sequence
                        If CompressedFlag = False Then
                            CompressedFlag = True
                            CompressedStartIndex = IndexRGB565Data
                        End If

                        'A running non-repetitive sequence ends with the previous point
                        If UnCompressedFlag = True Then
                            ' The current point starts a run, so the literal sequence ends one
                            ' point earlier.
                            UnCompressedLastIndex = IndexRGB565Data - 1
                            UnCompressedDoneFlag = True
                            UnCompressedFlag = False
                        End If
                    End If

                    'If the next point only matches this one, treat it as non-repetitive
                    If SameDataFlag(IndexRGB565Data + 1) = 2 Then

                        'Note the start of the non-repetitive sequence
                        If UnCompressedFlag = False Then
                            UnCompressedFlag = True
                            UnCompressedStartIndex = IndexRGB565Data
                        End If

                        'A running repetitive sequence ends with the previous point
                        If CompressedFlag = True Then
                            CompressedLastIndex = IndexRGB565Data - 1
                            CompressedDoneFlag = True
                            CompressedFlag = False
                        End If
                    End If
                ElseIf SameDataFlag(IndexRGB565Data) = 2 Then

                    'Only the left neighbor is the same, a running repetitive sequence ends here
                    If CompressedFlag = True Then
                        ' The run includes this point, its last matching neighbour.
                        CompressedLastIndex = IndexRGB565Data
                        CompressedDoneFlag = True
                        CompressedFlag = False
                    End If

                ElseIf SameDataFlag(IndexRGB565Data) = 0 Then

                    'No neighbor is the same, note the start of the non-repetitive sequence
                    If UnCompressedFlag = False Then
                        UnCompressedFlag = True
                        UnCompressedStartIndex = IndexRGB565Data
                    End If

                    'A running repetitive sequence ends with the previous point
                    If CompressedFlag = True Then
                        CompressedLastIndex = IndexRGB565Data - 1
                        CompressedDoneFlag = True
                        CompressedFlag = False
                    End If
                End If

                'If we are at the last point of the data stream and still in a sequence
                If IndexRGB565Data = ImageSize - 1 Then

                    'This is a fence post sequence
                    If CompressedFlag = True Then
                        ' The last point closes whatever sequence is still open, including itself
                        ' in it.
                        CompressedLastIndex = IndexRGB565Data
                        CompressedDoneFlag = True
                        CompressedFlag = False
                    End If

                    'This is a fence post sequence
                    If UnCompressedFlag = True Then
                        UnCompressedLastIndex = IndexRGB565Data
                        UnCompressedDoneFlag = True
                        UnCompressedFlag = False
                    End If
                End If

                'Non-repetitive sequence is done, handle long sequences over 127 points
                If UnCompressedDoneFlag = True Then

                    'Calculate the point count
                    BytesInPacket = UnCompressedLastIndex - UnCompressedStartIndex + 1
                    Index = 0
                    SequenceIndex = UnCompressedStartIndex

                    'Loop while not finished writing sequence
                    While Index < BytesInPacket

                        'Calculate the points in this packet
                        If BytesInPacket - Index > MaxBytesInPacket Then
                            PacketByteCount = MaxBytesInPacket
                        Else
                            PacketByteCount = BytesInPacket - Index
                        End If

                        'Keep count of bytes to make sure there are no overflows.
                        CompressedDataByteCount = CompressedDataByteCount + PacketByteCount

                        'SET THE UPPER TWO BITS FOR A NON-COMPRESSED SEQUENCE
                        CompressedRGB454Data(CompressedRGBIndex) = &H0 + PacketByteCount
                        CompressedRGBIndex = CompressedRGBIndex + 1
                        If CompressedRGBIndex >= CompressedRGB454Data.Length Then ReDim CompressedRGB454Data(CompressedRGBIndex + 1)

                        'Put the non-compressed byte data into the array
                        SubIndex = 0
                        ' A literal packet costs 1 + 2 × count bytes, with each point sent high
                        ' byte first, so 127 points take 255 bytes.
                        While (SubIndex < MaxBytesInPacket) And (Index < BytesInPacket)
                            CompressedRGB454Data(CompressedRGBIndex) = CByte(CompressedRGB565Data(SequenceIndex) >> 8)
                            CompressedRGBIndex = CompressedRGBIndex + 1
                            If CompressedRGBIndex >= CompressedRGB454Data.Length Then ReDim CompressedRGB454Data(CompressedRGBIndex + 1)
                            CompressedRGB454Data(CompressedRGBIndex) = CByte(CompressedRGB565Data(SequenceIndex) And 255)
                            CompressedRGBIndex = CompressedRGBIndex + 1
                            If CompressedRGBIndex >= CompressedRGB454Data.Length Then ReDim CompressedRGB454Data(CompressedRGBIndex + 1)
                            SequenceIndex = SequenceIndex + 1
                            Index = Index + 1
                            SubIndex = SubIndex + 1
                        End While
                    End While

                    'Check for gross error, mismatch of compressed bytes and indexing
                    If Math.Abs(CompressedDataByteCount - IndexRGB565Data) > 1 And IndexRGB565Data < ImageSize - 1 Then
                        Label_FileStatus.Text = "Rejected"
                        Label_FileStatus.BackColor = Color.Red
                        Label_FileStatus.ForeColor = Color.White
                        MsgBox("Total Compressed Bytes mismatch Index Bytes at index=" & Str(IndexRGB565Data), MsgBoxStyle.Critical, "BMP File Rejected")
                        TextBox_Status.Text = "Press button to choose your BMP file."
                        aBitmap.Dispose()
                        Exit Sub
                    End If

                    UnCompressedDoneFlag = False
                End If

                'Repetitive sequence is done, handle long sequences over 127 points
                If CompressedDoneFlag = True Then
                    'Calculate the point count
                    BytesInPacket = CompressedLastIndex - CompressedStartIndex + 1
                    Index = 0
                    SequenceIndex = CompressedStartIndex

                    'Loop while not finished writing sequence
                    While Index < BytesInPacket

                        'Calculate the points in this packet
                        If BytesInPacket - Index > MaxBytesInPacket Then
                            PacketByteCount = MaxBytesInPacket
                        Else
                            PacketByteCount = BytesInPacket - Index
                        End If

                        'Keep count of the bytes to make sure there are no overflows
                        CompressedDataByteCount = CompressedDataByteCount + PacketByteCount

                        'SET THE UPPER TWO BITS FOR A COMPRESSED SEQUENCE
                        CompressedRGB454Data(CompressedRGBIndex) = &H80 + PacketByteCount
                        CompressedRGBIndex = CompressedRGBIndex + 1
                        If CompressedRGBIndex >= CompressedRGB454Data.Length Then ReDim CompressedRGB454Data(CompressedRGBIndex + 1)

                        'Put the repeated color data into the array (High Byte)
                        CompressedRGB454Data(CompressedRGBIndex) = CByte(CompressedRGB565Data(SequenceIndex) >> 8)
                        CompressedRGBIndex = CompressedRGBIndex + 1
                        If CompressedRGBIndex >= CompressedRGB454Data.Length Then ReDim CompressedRGB454Data(CompressedRGBIndex + 1)

                        'Put the repeated color data into the array (Low Byte)
                        CompressedRGB454Data(CompressedRGBIndex) = CByte(CompressedRGB565Data(SequenceIndex) And 255)
                        CompressedRGBIndex = CompressedRGBIndex + 1
                        If CompressedRGBIndex >= CompressedRGB454Data.Length Then ReDim CompressedRGB454Data(CompressedRGBIndex + 1)
                        ' A repeat packet is always three bytes whatever its count. A run of 300
                        ' points splits into 127, 127 and 46 and costs 9 bytes.
                        Index = Index + PacketByteCount
                        SubIndex = SubIndex + PacketByteCount
                    End While

                    'Check for gross error, mismatch of compressed bytes and indexing
                    If Math.Abs(CompressedDataByteCount - IndexRGB565Data) > 1 And IndexRGB565Data < ImageSize - 1 Then
                        Label_FileStatus.Text = "Rejected"
                        Label_FileStatus.BackColor = Color.Red
                        Label_FileStatus.ForeColor = Color.White
                        MsgBox("Total Compressed Bytes mismatch Index Bytes at index=" & Str(IndexRGB565Data), MsgBoxStyle.Critical, "BMP File Rejected")
                        TextBox_Status.Text = "Press button to choose your BMP file."
                        aBitmap.Dispose()
                        Exit Sub
                    End If
                    CompressedDoneFlag = False
                End If

                IndexRGB565Data = IndexRGB565Data + 1
            End While

            'Time to process compressed RGB array
            CompressedRGB454Data(CompressedRGBIndex) = 0
            TotalCompressedRGBBytes = CompressedRGBIndex + 1

            Label_CompressedBytes.Text = TotalCompressedRGBBytes.ToString

            'Check if compressed bitmap is bigger than allowed
            If TotalCompressedRGBBytes > MaxAllowedBytes Then
                ErrorMessage = "Compressed BMP Image is too large." & vbCrLf & vbCrLf _
                    & "Compressed bytes:" & TotalCompressedRGBBytes.ToString & vbCrLf _
                    & "Allowed bytes: " & MaxAllowedBytes.ToString
                Label_FileStatus.Text = "Rejected"
                Label_FileStatus.BackColor = Color.Red
                Label_FileStatus.ForeColor = Color.White
                MsgBox(ErrorMessage, MsgBoxStyle.Critical, "BMP File Rejected")
                TextBox_Status.Text = "Press button to choose your BMP file."
                aBitmap.Dispose()
                Exit Sub
            Else
                Label_FileStatus.Text = "Accepted"
                Label_FileStatus.BackColor = Color.LightGreen
                Label_FileStatus.ForeColor = SystemColors.ControlText
                TextBox_Status.Text = "Select download menu on " & DisplayName & "Touch and Press Download button above."
                Button_StartDownload.Enabled = True
                Me.Refresh()
            End If
            aBitmap.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Only FirmwareOld's event is handled. Old changes state whichever button is picked, so this
    ''' one handler covers both choices.
    ''' </summary>
    Private Sub RadioButton_Firmware_CheckedChanged(ByVal sender As System.Object, _
      ByVal e As System.EventArgs) Handles RadioButton_FirmwareOld.CheckedChanged
        If RadioButton_FirmwareOld.Checked = True Then
            Label_SizeLimit.Text = "<= 11776"
            MaxAllowedBytes = 11776
        Else
            Label_SizeLimit.Text = "<= 28160"
            MaxAllowedBytes = 28160
        End If
    End Sub

End Class
