<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.Label1 = New System.Windows.Forms.Label
        Me.Button_StartDownload = New System.Windows.Forms.Button
        Me.TextBox_BMPFile = New System.Windows.Forms.TextBox
        Me.ProgressBar_Download = New System.Windows.Forms.ProgressBar
        Me.Button_ChooseFile = New System.Windows.Forms.Button
        Me.TextBox_Status = New System.Windows.Forms.TextBox
        Me.Label_Width = New System.Windows.Forms.Label
        Me.Label_Height = New System.Windows.Forms.Label
        Me.Label_UncompressedBytes = New System.Windows.Forms.Label
        Me.Label_CompressedBytes = New System.Windows.Forms.Label
        Me.GroupBox_BMPFile = New System.Windows.Forms.GroupBox
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label_SizeLimit = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label_DownloadStatus = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label_FileStatus = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label_BitDepth = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.RadioButton_FirmwareNew = New System.Windows.Forms.RadioButton
        Me.RadioButton_FirmwareOld = New System.Windows.Forms.RadioButton
        Me.GroupBox_BMPFile.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(14, 17)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(52, 13)
        Me.Label1.TabIndex = 12
        Me.Label1.Text = "Filename:"
        '
        'Button_StartDownload
        '
        Me.Button_StartDownload.Enabled = False
        Me.Button_StartDownload.Location = New System.Drawing.Point(222, 233)
        Me.Button_StartDownload.Name = "Button_StartDownload"
        Me.Button_StartDownload.Size = New System.Drawing.Size(75, 39)
        Me.Button_StartDownload.TabIndex = 11
        Me.Button_StartDownload.Text = "Download"
        Me.Button_StartDownload.UseVisualStyleBackColor = True
        '
        'TextBox_BMPFile
        '
        Me.TextBox_BMPFile.Location = New System.Drawing.Point(17, 33)
        Me.TextBox_BMPFile.Name = "TextBox_BMPFile"
        Me.TextBox_BMPFile.ReadOnly = True
        Me.TextBox_BMPFile.Size = New System.Drawing.Size(246, 20)
        Me.TextBox_BMPFile.TabIndex = 10
        '
        'ProgressBar_Download
        '
        Me.ProgressBar_Download.Location = New System.Drawing.Point(15, 337)
        Me.ProgressBar_Download.Maximum = 230400
        Me.ProgressBar_Download.Name = "ProgressBar_Download"
        Me.ProgressBar_Download.Size = New System.Drawing.Size(282, 23)
        Me.ProgressBar_Download.Step = 1
        Me.ProgressBar_Download.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.ProgressBar_Download.TabIndex = 9
        '
        'Button_ChooseFile
        '
        Me.Button_ChooseFile.Location = New System.Drawing.Point(15, 233)
        Me.Button_ChooseFile.Name = "Button_ChooseFile"
        Me.Button_ChooseFile.Size = New System.Drawing.Size(75, 39)
        Me.Button_ChooseFile.TabIndex = 14
        Me.Button_ChooseFile.Text = "Choose BMP File"
        Me.Button_ChooseFile.UseVisualStyleBackColor = True
        '
        'TextBox_Status
        '
        Me.TextBox_Status.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBox_Status.Location = New System.Drawing.Point(15, 291)
        Me.TextBox_Status.Multiline = True
        Me.TextBox_Status.Name = "TextBox_Status"
        Me.TextBox_Status.ReadOnly = True
        Me.TextBox_Status.Size = New System.Drawing.Size(282, 40)
        Me.TextBox_Status.TabIndex = 15
        Me.TextBox_Status.Text = "Press button to choose your BMP file."
        Me.TextBox_Status.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label_Width
        '
        Me.Label_Width.AutoSize = True
        Me.Label_Width.Location = New System.Drawing.Point(146, 76)
        Me.Label_Width.Name = "Label_Width"
        Me.Label_Width.Size = New System.Drawing.Size(19, 13)
        Me.Label_Width.TabIndex = 16
        Me.Label_Width.Text = " ---"
        '
        'Label_Height
        '
        Me.Label_Height.AutoSize = True
        Me.Label_Height.Location = New System.Drawing.Point(146, 90)
        Me.Label_Height.Name = "Label_Height"
        Me.Label_Height.Size = New System.Drawing.Size(19, 13)
        Me.Label_Height.TabIndex = 17
        Me.Label_Height.Text = " ---"
        '
        'Label_UncompressedBytes
        '
        Me.Label_UncompressedBytes.AutoSize = True
        Me.Label_UncompressedBytes.Location = New System.Drawing.Point(146, 118)
        Me.Label_UncompressedBytes.Name = "Label_UncompressedBytes"
        Me.Label_UncompressedBytes.Size = New System.Drawing.Size(19, 13)
        Me.Label_UncompressedBytes.TabIndex = 18
        Me.Label_UncompressedBytes.Text = " ---"
        '
        'Label_CompressedBytes
        '
        Me.Label_CompressedBytes.AutoSize = True
        Me.Label_CompressedBytes.Location = New System.Drawing.Point(146, 132)
        Me.Label_CompressedBytes.Name = "Label_CompressedBytes"
        Me.Label_CompressedBytes.Size = New System.Drawing.Size(19, 13)
        Me.Label_CompressedBytes.TabIndex = 19
        Me.Label_CompressedBytes.Text = " ---"
        '
        'GroupBox_BMPFile
        '
        Me.GroupBox_BMPFile.Controls.Add(Me.Label15)
        Me.GroupBox_BMPFile.Controls.Add(Me.Label14)
        Me.GroupBox_BMPFile.Controls.Add(Me.Label13)
        Me.GroupBox_BMPFile.Controls.Add(Me.Label_SizeLimit)
        Me.GroupBox_BMPFile.Controls.Add(Me.Label11)
        Me.GroupBox_BMPFile.Controls.Add(Me.Label10)
        Me.GroupBox_BMPFile.Controls.Add(Me.Label9)
        Me.GroupBox_BMPFile.Controls.Add(Me.Label_DownloadStatus)
        Me.GroupBox_BMPFile.Controls.Add(Me.Label8)
        Me.GroupBox_BMPFile.Controls.Add(Me.Label_FileStatus)
        Me.GroupBox_BMPFile.Controls.Add(Me.Label7)
        Me.GroupBox_BMPFile.Controls.Add(Me.Label2)
        Me.GroupBox_BMPFile.Controls.Add(Me.Label3)
        Me.GroupBox_BMPFile.Controls.Add(Me.Label4)
        Me.GroupBox_BMPFile.Controls.Add(Me.Label5)
        Me.GroupBox_BMPFile.Controls.Add(Me.Label6)
        Me.GroupBox_BMPFile.Controls.Add(Me.Label_BitDepth)
        Me.GroupBox_BMPFile.Controls.Add(Me.TextBox_BMPFile)
        Me.GroupBox_BMPFile.Controls.Add(Me.Label_CompressedBytes)
        Me.GroupBox_BMPFile.Controls.Add(Me.Label1)
        Me.GroupBox_BMPFile.Controls.Add(Me.Label_UncompressedBytes)
        Me.GroupBox_BMPFile.Controls.Add(Me.Label_Width)
        Me.GroupBox_BMPFile.Controls.Add(Me.Label_Height)
        Me.GroupBox_BMPFile.Location = New System.Drawing.Point(15, 12)
        Me.GroupBox_BMPFile.Name = "GroupBox_BMPFile"
        Me.GroupBox_BMPFile.Size = New System.Drawing.Size(282, 204)
        Me.GroupBox_BMPFile.TabIndex = 20
        Me.GroupBox_BMPFile.TabStop = False
        Me.GroupBox_BMPFile.Text = "BMP File to Download"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(230, 60)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(33, 13)
        Me.Label15.TabIndex = 36
        Me.Label15.Text = "Limit"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(146, 60)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(39, 13)
        Me.Label14.TabIndex = 35
        Me.Label14.Text = "Value"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(14, 60)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(53, 13)
        Me.Label13.TabIndex = 34
        Me.Label13.Text = "Statistic"
        '
        'Label_SizeLimit
        '
        Me.Label_SizeLimit.AutoSize = True
        Me.Label_SizeLimit.Location = New System.Drawing.Point(211, 132)
        Me.Label_SizeLimit.Name = "Label_SizeLimit"
        Me.Label_SizeLimit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label_SizeLimit.Size = New System.Drawing.Size(52, 13)
        Me.Label_SizeLimit.TabIndex = 33
        Me.Label_SizeLimit.Text = "<= 28160"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(235, 104)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(28, 13)
        Me.Label11.TabIndex = 32
        Me.Label11.Text = "= 24"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(223, 90)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(40, 13)
        Me.Label10.TabIndex = 31
        Me.Label10.Text = "<= 240"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(223, 76)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(40, 13)
        Me.Label9.TabIndex = 30
        Me.Label9.Text = "<= 310"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label_DownloadStatus
        '
        Me.Label_DownloadStatus.AutoSize = True
        Me.Label_DownloadStatus.BackColor = System.Drawing.SystemColors.Control
        Me.Label_DownloadStatus.Location = New System.Drawing.Point(146, 174)
        Me.Label_DownloadStatus.Name = "Label_DownloadStatus"
        Me.Label_DownloadStatus.Size = New System.Drawing.Size(19, 13)
        Me.Label_DownloadStatus.TabIndex = 29
        Me.Label_DownloadStatus.Text = " ---"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(14, 174)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(91, 13)
        Me.Label8.TabIndex = 28
        Me.Label8.Text = "Download Status:"
        '
        'Label_FileStatus
        '
        Me.Label_FileStatus.AutoSize = True
        Me.Label_FileStatus.BackColor = System.Drawing.SystemColors.Control
        Me.Label_FileStatus.Location = New System.Drawing.Point(146, 160)
        Me.Label_FileStatus.Name = "Label_FileStatus"
        Me.Label_FileStatus.Size = New System.Drawing.Size(19, 13)
        Me.Label_FileStatus.TabIndex = 27
        Me.Label_FileStatus.Text = " ---"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(14, 160)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(59, 13)
        Me.Label7.TabIndex = 26
        Me.Label7.Text = "File Status:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(14, 104)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(54, 13)
        Me.Label2.TabIndex = 25
        Me.Label2.Text = "Bit Depth:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(14, 132)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(96, 13)
        Me.Label3.TabIndex = 24
        Me.Label3.Text = "Compressed bytes:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(14, 118)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(109, 13)
        Me.Label4.TabIndex = 23
        Me.Label4.Text = "Uncompressed bytes:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(14, 76)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(78, 13)
        Me.Label5.TabIndex = 21
        Me.Label5.Text = "Width in pixels:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(14, 90)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(81, 13)
        Me.Label6.TabIndex = 22
        Me.Label6.Text = "Height in pixels:"
        '
        'Label_BitDepth
        '
        Me.Label_BitDepth.AutoSize = True
        Me.Label_BitDepth.Location = New System.Drawing.Point(146, 104)
        Me.Label_BitDepth.Name = "Label_BitDepth"
        Me.Label_BitDepth.Size = New System.Drawing.Size(19, 13)
        Me.Label_BitDepth.TabIndex = 20
        Me.Label_BitDepth.Text = " ---"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.RadioButton_FirmwareNew)
        Me.GroupBox1.Controls.Add(Me.RadioButton_FirmwareOld)
        Me.GroupBox1.Location = New System.Drawing.Point(95, 222)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(123, 52)
        Me.GroupBox1.TabIndex = 21
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Firmware Version"
        '
        'RadioButton_FirmwareNew
        '
        Me.RadioButton_FirmwareNew.AutoSize = True
        Me.RadioButton_FirmwareNew.Checked = True
        Me.RadioButton_FirmwareNew.Location = New System.Drawing.Point(6, 32)
        Me.RadioButton_FirmwareNew.Name = "RadioButton_FirmwareNew"
        Me.RadioButton_FirmwareNew.Size = New System.Drawing.Size(112, 17)
        Me.RadioButton_FirmwareNew.TabIndex = 1
        Me.RadioButton_FirmwareNew.TabStop = True
        Me.RadioButton_FirmwareNew.Text = "A21/B02 or newer"
        Me.RadioButton_FirmwareNew.UseVisualStyleBackColor = True
        '
        'RadioButton_FirmwareOld
        '
        Me.RadioButton_FirmwareOld.AutoSize = True
        Me.RadioButton_FirmwareOld.Location = New System.Drawing.Point(6, 14)
        Me.RadioButton_FirmwareOld.Name = "RadioButton_FirmwareOld"
        Me.RadioButton_FirmwareOld.Size = New System.Drawing.Size(82, 17)
        Me.RadioButton_FirmwareOld.TabIndex = 0
        Me.RadioButton_FirmwareOld.Text = "A20 or older"
        Me.RadioButton_FirmwareOld.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(312, 376)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox_BMPFile)
        Me.Controls.Add(Me.TextBox_Status)
        Me.Controls.Add(Me.Button_ChooseFile)
        Me.Controls.Add(Me.Button_StartDownload)
        Me.Controls.Add(Me.ProgressBar_Download)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "SmartTouch Downloader V3.1"
        Me.GroupBox_BMPFile.ResumeLayout(False)
        Me.GroupBox_BMPFile.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button_StartDownload As System.Windows.Forms.Button
    Friend WithEvents TextBox_BMPFile As System.Windows.Forms.TextBox
    Friend WithEvents ProgressBar_Download As System.Windows.Forms.ProgressBar
    Friend WithEvents Button_ChooseFile As System.Windows.Forms.Button
    Friend WithEvents TextBox_Status As System.Windows.Forms.TextBox
    Friend WithEvents Label_Width As System.Windows.Forms.Label
    Friend WithEvents Label_Height As System.Windows.Forms.Label
    Friend WithEvents Label_UncompressedBytes As System.Windows.Forms.Label
    Friend WithEvents Label_CompressedBytes As System.Windows.Forms.Label
    Friend WithEvents GroupBox_BMPFile As System.Windows.Forms.GroupBox
    Friend WithEvents Label_BitDepth As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label_FileStatus As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label_DownloadStatus As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label_SizeLimit As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton_FirmwareNew As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton_FirmwareOld As System.Windows.Forms.RadioButton

End Class
