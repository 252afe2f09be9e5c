''' <summary>
''' Checks Form1's picture statistics, its accept and reject rules and its firmware size limit by
''' driving it through FormDriver, with BMP files written to the temp folder for each case.
''' WriteTinyPicture gives a picture small enough that its compressed size can be traced byte for
''' byte, and DownloadTests sends the same picture. WriteNoisyPicture gives pictures whose
''' compressed size follows from their point count alone, since no point repeats. The firmware
''' choice is set on the form, so tests that depend on it choose the file after pressing the radio
''' button.
''' </summary>
Public Class Form1Tests

    ''' <summary>
    ''' Six points a row, the bottom row first: a run of four brown points, then red, green,
    ''' green as one literal packet (a lone equal pair stays literal), then a run of five black.
    ''' </summary>
    Public Shared Function WriteTinyPicture() As String
        Dim Brown As Color = Color.FromArgb(200, 100, 50)
        Dim Rows()() As Color = { _
            New Color() {Color.Lime, Color.Black, Color.Black, Color.Black, Color.Black, Color.Black}, _
            New Color() {Brown, Brown, Brown, Brown, Color.Red, Color.Lime}}
        ' Y counts from the top, so Rows(1) is the bottom row and is sent first; its last point,
        ' lime, meets the top row's first lime, giving the equal pair that stays literal.
        Return FormDriver.WritePicture("tiny", 6, 2, Function(X, Y) Rows(Y)(X))
    End Function

    <Fact>
    Public Sub Start_ShowsTitleFirmwareLabelsAndLimit()
        Using Driver As New FormDriver()
            Assert.Equal("EasyTouch Downloader V3.1", Driver.Form.Text)
            Assert.Equal("N04 or older", Driver.Find("RadioButton_FirmwareOld").Text)
            Assert.Equal("N05/B02 or newer", Driver.Find("RadioButton_FirmwareNew").Text)
            ' The new firmware is selected at start, which is why the 28160 limit shows without
            ' any press.
            Assert.True(CType(Driver.Find("RadioButton_FirmwareNew"), RadioButton).Checked)
            Assert.Equal("<= 28160", Driver.Find("Label_SizeLimit").Text)
        End Using
    End Sub

    <Fact>
    Public Sub ChooseFile_Accepted_ShowsStatisticsAndEnablesDownload()
        Using Driver As New FormDriver()
            Driver.ChooseFile(WriteTinyPicture())
            Assert.Equal("tiny.bmp", Driver.Find("TextBox_BMPFile").Text)
            Assert.Equal("6", Driver.Find("Label_Width").Text)
            Assert.Equal("2", Driver.Find("Label_Height").Text)
            Assert.Equal("24", Driver.Find("Label_BitDepth").Text)
            ' 6 x 2 points at 3 bytes each.
            Assert.Equal("36", Driver.Find("Label_UncompressedBytes").Text)
            '4 size bytes, run 84 C6 1F, literal 03 and three points, run 85 00 07, end byte 0
            Assert.Equal("18", Driver.Find("Label_CompressedBytes").Text)
            Assert.Equal("Accepted", Driver.Find("Label_FileStatus").Text)
            Assert.True(Driver.Find("Button_StartDownload").Enabled)
            Assert.Equal("", Driver.Message)
        End Using
    End Sub

    <Fact>
    Public Sub ChooseFile_Rejected_ShowsMessageAndDisablesDownload()
        ' The noisy case is 151 x 100 = 15100 points in 119 literal packets of at most 127, so 4 +
        ' 119 + 2 x 15100 + 1 = 30324 bytes, above 28160.
        Dim Cases As New Dictionary(Of String, String) From { _
            {FormDriver.WritePicture("argb", 4, 4, Function(X, Y) Color.Red, Imaging.PixelFormat.Format32bppArgb), "BMP file is not 24 bit"}, _
            {FormDriver.WritePicture("wide", 311, 2, Function(X, Y) Color.Red), "BMP file pixel width > 310 pixels"}, _
            {FormDriver.WritePicture("tall", 2, 241, Function(X, Y) Color.Red), "BMP file pixel height > 240 pixels"}, _
            {FormDriver.WriteNoisyPicture(151, 100), "Compressed BMP Image is too large." & vbCrLf & vbCrLf _
                & "Compressed bytes:30324" & vbCrLf & "Allowed bytes: 28160"}}
        Using Driver As New FormDriver()
            ' The tiny picture is accepted first so the first rejection is seen to disable an
            ' enabled button; all cases run on the same form, so each later one follows the
            ' previous rejection.
            Driver.ChooseFile(WriteTinyPicture())
            Assert.True(Driver.Find("Button_StartDownload").Enabled)
            For Each Rejected As KeyValuePair(Of String, String) In Cases
                Driver.ChooseFile(Rejected.Key)
                Assert.Equal("BMP File Rejected", Driver.MessageTitle)
                Assert.Equal(Rejected.Value, Driver.Message)
                Assert.Equal("Rejected", Driver.Find("Label_FileStatus").Text)
                Assert.False(Driver.Find("Button_StartDownload").Enabled)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub FirmwareVersion_SetsTheSizeLimit()
        '81 x 80 points in 52 literal packets: 4 + 52 + 2 x 6480 + 1 = 13017 bytes
        Dim Picture As String = FormDriver.WriteNoisyPicture(81, 80)
        Using Driver As New FormDriver()
            Driver.Press("RadioButton_FirmwareOld")
            Assert.Equal("<= 11776", Driver.Find("Label_SizeLimit").Text)
            Driver.ChooseFile(Picture)
            ' The compressed count is the same under either firmware; only the verdict changes.
            Assert.Equal("13017", Driver.Find("Label_CompressedBytes").Text)
            Assert.Equal("Rejected", Driver.Find("Label_FileStatus").Text)
            Assert.Contains("Allowed bytes: 11776", Driver.Message)

            Driver.Press("RadioButton_FirmwareNew")
            Assert.Equal("<= 28160", Driver.Find("Label_SizeLimit").Text)
            ' The same file is chosen again after the switch and is then accepted.
            Driver.ChooseFile(Picture)
            Assert.Equal("Accepted", Driver.Find("Label_FileStatus").Text)
        End Using
    End Sub

End Class
