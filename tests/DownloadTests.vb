Imports System.IO

''' <summary>
''' Plugs in the stand-ins from stubs/ as stubs/plug does: socat's linked pty pair, with
''' /dev/ttyUSB0 at the program's end, and Display.exe at the other end. Dispose unplugs them.
''' </summary>
Public Class Cable
    Implements IDisposable

    ''' <summary>
    ''' The display's end of the pty pair; /dev/ttyUSB0 is the program's end, the same path
    ''' Display.exe writes into the registry as the cable's port.
    ''' </summary>
    Public Const DisplayEnd As String = "/tmp/display-end"
    Public Shared ReadOnly PicturePath As String = Path.Combine(Path.GetTempPath(), "display.bmp")
    Public ReadOnly Display As Process
    Private ReadOnly Pair As Process

    Public Sub New(ByVal Firmware As String)
        Pair = Process.Start("socat", "pty,link=/dev/ttyUSB0,raw,echo=0 pty,link=" & DisplayEnd & ",raw,echo=0")
        ' socat creates the links after it starts, so this polls every 100 ms until both exist;
        ' stale links from an earlier run would let it pass at once, which is why Dispose deletes
        ' them.
        While Not (File.Exists("/dev/ttyUSB0") And File.Exists(DisplayEnd))
            Threading.Thread.Sleep(100)
        End While
        Dim Start As New ProcessStartInfo("mono", String.Join(" ", _
            Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Display.exe"), Firmware, DisplayEnd, PicturePath))
        Start.UseShellExecute = False
        Start.RedirectStandardOutput = True
        Display = Process.Start(Start)
        ' Display.exe prints this line only after writing the registry entry and opening its port,
        ' so this blocks until the display can answer a start command.
        Assert.StartsWith("Display ready", Display.StandardOutput.ReadLine())
    End Sub

    ''' <summary>Pulls the cable out. socat, killed, leaves its links behind, leading nowhere.</summary>
    Public Sub Unplug()
        ' Afterwards Form1 still finds the port name in the registry, but the port no longer
        ' opens, which the last case of Download_Failed relies on.
        Pair.Kill()
        Pair.WaitForExit()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Display.Kill()
        ' Unplug may already have run, as in the pulled-cable case, and killing a process that has
        ' exited would throw.
        If Not Pair.HasExited Then Unplug()
        ' The links outlive socat, so they are removed here to keep the next Cable's wait loop
        ' from seeing them before its own socat is up.
        File.Delete("/dev/ttyUSB0")
        File.Delete(DisplayEnd)
    End Sub
End Class

Public Class DownloadTests

    <Fact>
    Public Sub Download_Completed_DisplayShowsThePicture()
        Dim Picture As String = Form1Tests.WriteTinyPicture()
        ' The cable is plugged before the form starts; Using disposes Driver first, then the
        ' cable.
        Using Plugged As New Cable("new"), Driver As New FormDriver()
            Driver.ChooseFile(Picture)
            Driver.Press("Button_StartDownload")
            ' An empty Message means no message box was shown during the download.
            Assert.Equal("", Driver.Message)
            Assert.Equal("Download to EasyTouch Successful!", Driver.Find("TextBox_Status").Text)
            Assert.Equal("Completed", Driver.Find("Label_DownloadStatus").Text)
            Assert.True(Driver.Find("Button_StartDownload").Enabled)
            'Size bytes, byte count 18, run, literal packet, run and end byte
            Assert.Equal("Received: 00 06 00 02 00 12 84 C6 1F 03 F0 07 0F 87 0F 87 85 00 07 00", _
                Plugged.Display.StandardOutput.ReadLine())
            ' The display prints the received bytes before saving and this line after, so reading
            ' both in order also shows the file was saved.
            Assert.Equal("Picture written to " & Cable.PicturePath, Plugged.Display.StandardOutput.ReadLine())
        End Using
        ' Opened after the Using block, when the display has been killed but the BMP it saved
        ' remains.
        Using Chosen As New Bitmap(Picture), Shown As New Bitmap(Cable.PicturePath)
            Assert.Equal(Imaging.PixelFormat.Format24bppRgb, Shown.PixelFormat)
            Assert.Equal(Chosen.Size, Shown.Size)
            For Y As Integer = 0 To Chosen.Height - 1
                For X As Integer = 0 To Chosen.Width - 1
                    Dim Point As Color = Chosen.GetPixel(X, Y)
                    ' The display keeps 4 bits of red, 5 of green and 4 of blue, so the chosen
                    ' colour is cut the same way; brown (200, 100, 50) comes back as (192, 96,
                    ' 48).
                    Assert.Equal(Color.FromArgb((Point.R >> 4) << 4, (Point.G >> 3) << 3, (Point.B >> 4) << 4), Shown.GetPixel(X, Y))
                Next
            Next
        End Using
    End Sub

    <Fact>
    Public Sub Download_Failed_ShowsTheFailingStepsMessage()
        Using Driver As New FormDriver()
            '13017 compressed bytes, accepted with the new firmware chosen
            Driver.ChooseFile(FormDriver.WriteNoisyPicture(81, 80))

            ' With no Cable plugged, the download fails at finding the cable.
            Driver.Press("Button_StartDownload")
            Assert.Equal("Cannot find EasyTouch USB Download Cable", Driver.Message)
            Assert.Equal("EasyTouch USB Download Cable Not Found", Driver.Find("TextBox_Status").Text)
            Assert.Equal("Failed", Driver.Find("Label_DownloadStatus").Text)
            Assert.True(Driver.Find("Button_StartDownload").Enabled)

            ' 13017 bytes fits the form's new-firmware limit of 28160 but not the old display's
            ' 11776, so the display answers the size header with its size error.
            Using New Cable("old")
                Driver.Press("Button_StartDownload")
            End Using
            Assert.Equal("Graphics Size Error Received from EasyTouch", Driver.Message)
            Assert.Equal("Graphics Size Error Received from EasyTouch", Driver.Find("TextBox_Status").Text)
            Assert.Equal("Failed", Driver.Find("Label_DownloadStatus").Text)
            Assert.True(Driver.Find("Button_StartDownload").Enabled)

            'Found in the registry, but pulled out, so its port no longer opens
            Using Pulled As New Cable("new")
                ' Unplugged before pressing, so the cable is still found and only opening its port
                ' can fail.
                Pulled.Unplug()
                Driver.Press("Button_StartDownload")
            End Using
            ' The message ends with detail that varies, so only its start is checked, and the
            ' status box must repeat it exactly.
            Assert.StartsWith("Communication to EasyTouch Could Not Be Opened: ", Driver.Message)
            Assert.Equal(Driver.Message, Driver.Find("TextBox_Status").Text)
            Assert.Equal("Failed", Driver.Find("Label_DownloadStatus").Text)
            Assert.True(Driver.Find("Button_StartDownload").Enabled)
        End Using
    End Sub

End Class
