Imports System.IO

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives Form1 as a person would. A timer, which ticks while a dialog is shown, types the file
''' name into the Open dialog and reads and closes each message box.
''' </summary>
Public Class FormDriver
    Implements IDisposable

    Public ReadOnly Form As New Form1()
    Public MessageTitle As String
    Public Message As String
    Private FileName As String

    Public Sub New()
        Form.Show()
    End Sub

    Public Function Find(ByVal Name As String) As Control
        Return Form.Controls.Find(Name, True)(0)
    End Function

    ''' <summary>Clicks the button or radio button, answering each dialog that the click shows.</summary>
    Public Sub Press(ByVal Name As String, Optional ByVal FileName As String = Nothing)
        Me.FileName = FileName
        MessageTitle = ""
        Message = ""
        Dim Ticker As New Timer() With {.Interval = 100}
        AddHandler Ticker.Tick, AddressOf AnswerDialogs
        Ticker.Start()
        Dim Clicked As Object = Find(Name)
        Clicked.PerformClick()
        Ticker.Dispose()
    End Sub

    Public Sub ChooseFile(ByVal FileName As String)
        Press("Button_ChooseFile", FileName)
    End Sub

    Private Sub AnswerDialogs(ByVal sender As Object, ByVal e As EventArgs)
        Dim Shown(Application.OpenForms.Count - 1) As Form
        CType(Application.OpenForms, ICollection).CopyTo(Shown, 0)
        For Each Dialog As Form In Shown
            If Dialog.Text = "Open" And FileName IsNot Nothing Then
                Dim Controls As List(Of Control) = AllControls(Dialog)
                Controls.Find(Function(C) TypeOf C Is ComboBox AndAlso _
                    CType(C, ComboBox).DropDownStyle = ComboBoxStyle.DropDown AndAlso C.Text = "").Text = FileName
                FileName = Nothing
                CType(Controls.Find(Function(C) TypeOf C Is Button AndAlso C.Text = "Open"), Button).PerformClick()
            ElseIf Dialog.GetType().Name = "MessageBoxForm" Then
                'Mono's message box keeps its text in this field and draws it itself
                MessageTitle = Dialog.Text
                Message = CStr(Dialog.GetType().GetField("msgbox_text", _
                    Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Dialog))
                Dialog.Close()
            End If
        Next
    End Sub

    Private Shared Function AllControls(ByVal Parent As Control) As List(Of Control)
        Dim Found As New List(Of Control)
        For Each Child As Control In Parent.Controls
            Found.Add(Child)
            Found.AddRange(AllControls(Child))
        Next
        Return Found
    End Function

    ''' <summary>Writes a BMP file whose point at (X, Y) has the colour Colour(X, Y).</summary>
    Public Shared Function WritePicture(ByVal Name As String, ByVal Width As Integer, ByVal Height As Integer, _
      ByVal Colour As Func(Of Integer, Integer, Color), _
      Optional ByVal Format As Imaging.PixelFormat = Imaging.PixelFormat.Format24bppRgb) As String
        Dim FilePath As String = Path.Combine(Path.GetTempPath(), Name & ".bmp")
        Using Picture As New Bitmap(Width, Height, Format)
            For Y As Integer = 0 To Height - 1
                For X As Integer = 0 To Width - 1
                    Picture.SetPixel(X, Y, Colour(X, Y))
                Next
            Next
            Picture.Save(FilePath, Imaging.ImageFormat.Bmp)
        End Using
        Return FilePath
    End Function

    ''' <summary>
    ''' Black and white by turns, with an odd width, so that no point equals the next one in the
    ''' stream and every point costs two bytes.
    ''' </summary>
    Public Shared Function WriteNoisyPicture(ByVal Width As Integer, ByVal Height As Integer) As String
        Return WritePicture("noisy" & Width & "x" & Height, Width, Height, _
            Function(X, Y) If((X + Y) Mod 2 = 0, Color.Black, Color.White))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Form.Dispose()
    End Sub
End Class
