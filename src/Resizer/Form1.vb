Imports System.ComponentModel

Namespace Resizer
Public Class Form1

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private cancel_process = False

    Private Sub ButtonSelectFiles_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSelectFiles.Click
        ' A cancelled dialog keeps the list as it was.
        If OpenFileDialog1.ShowDialog() <> DialogResult.OK Then Exit Sub
        Dim filenames As Array = OpenFileDialog1.FileNames
        ' Sorting makes the numbering follow path order.
        Array.Sort(filenames)
        TextBoxFileList.Lines = filenames
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        ' Both buttons stay off until ResetForm, because DoEvents below lets clicks through
        ' mid-run.
        ButtonOK.Enabled = False
        ButtonSelectFiles.Enabled = False
        ' ResetForm runs in Finally, so a run that fails still gives the buttons back.
        Try
            Dim num_file As Integer
            Dim start_time As DateTime = DateTime.Now
            ' The list is read once, so lines edited mid-run through DoEvents change neither the
            ' files nor the count.
            Dim file_list As String() = TextBoxFileList.Lines
            For Each file As String In file_list
                Dim num_file_str As String
                num_file += 1
                ' Pads numbers 1 to 9 to two digits so outputs 01 to 99 sort in order.
                If num_file < 10 Then
                    num_file_str = "0" & num_file.ToString
                Else
                    num_file_str = num_file.ToString
                End If
                ' Keeps everything up to and including the last directory separator, so the output is
                ' written beside the original.
                Dim path As String = file.Remove(file.LastIndexOf(IO.Path.DirectorySeparatorChar) + 1, file.Length - file.LastIndexOf(IO.Path.DirectorySeparatorChar) - 1)
                Dim filename As String = file.Remove(0, file.LastIndexOf(IO.Path.DirectorySeparatorChar) + 1)
                LabelCurrentWork.Text = "Current file: " & filename & " -> " & Me.TextBoxFilename.Text & num_file_str & ".jpg"
                ' Forces a repaint now, since the loop holds the UI thread until DoEvents.
                LabelCurrentWork.Refresh()
                Dim original_pic As New Bitmap(file)
                Dim new_pic As Image = ShrinkImage(original_pic)
                ' Percentage of files done. For example, 3 of 8 gives 37.5, which is stored as 38.
                ProgressBar.Value = (num_file / file_list.Length) * 100
                ProgressBar.Refresh()
                SaveImage(new_pic, path & Me.TextBoxFilename.Text & num_file_str & ".jpg", TextBoxCompression.Text)
                original_pic.Dispose()
                new_pic.Dispose()
                original_pic = Nothing
                new_pic = Nothing
                GC.Collect()
                Application.DoEvents()
            Next
            Dim end_time As DateTime = DateTime.Now
            Dim elapsed_time As TimeSpan = end_time.Subtract(start_time)

            Dim message As String = "The resizing of " & num_file.ToString & " files took "

            ' A run under one second adds no duration to the message.
            If elapsed_time.Hours > 0 Then
                'If it takes hours we think it's so damn wrong that we don't even bother about mills or minutes
                message &= elapsed_time.Hours.ToString & " hours, " & elapsed_time.Minutes.ToString & " minutes and " & elapsed_time.Seconds.ToString & " seconds."
            ElseIf elapsed_time.Minutes > 0 Then
                'If it only takes minutes we think it's quite damn wrong
                message &= elapsed_time.Minutes.ToString & " minutes and " & elapsed_time.Seconds.ToString & " seconds."
            ElseIf elapsed_time.Seconds > 0 Then
                message &= elapsed_time.Seconds.ToString & " seconds."
            End If

            MessageBox.Show(message, "Done")
        Catch ex As Exception
            ' A file that cannot be loaded or a size that is not a number stops the run here.
            MessageBox.Show(ex.Message, "Error")
        Finally
            ResetForm()
        End Try
    End Sub

    Private Sub ResetForm()
        LabelCurrentWork.Text = ""
        ProgressBar.Value = 0
        ButtonOK.Enabled = True
        ButtonSelectFiles.Enabled = True
        cancel_process = False
    End Sub

    Private Function ShrinkImage(ByVal from_pic As Image) As Image
        Dim new_temp_pic As Bitmap = New Bitmap(from_pic)
        Dim newProp As Double
        Dim newHeight As Integer
        ' The +1 offsets the decrement that runs before the first height test.
        Dim num_newWid As Integer = CInt(Me.TextBoxWidth.Text) + 1
        ' Width starts at the max width and drops one pixel per pass until the scaled height fits,
        ' keeping the aspect ratio. For example, 1500x2000 in a 500x400 box ends at 300x400.
        Do
            num_newWid -= 1
            newProp = from_pic.Width / num_newWid
            newHeight = CInt(from_pic.Height / newProp)
        Loop While newHeight > CInt(Me.TextBoxHeight.Text)
        Dim new_pic As New Bitmap(num_newWid, newHeight)
        Dim g As Graphics = Graphics.FromImage(new_pic)
        g.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic
        g.DrawImage(new_temp_pic, 0, 0, num_newWid, newHeight)

        Dim retval As Image = new_pic

        new_temp_pic.Dispose()
        g.Dispose()
        new_temp_pic = Nothing
        num_newWid = Nothing
        newHeight = Nothing
        newProp = Nothing
        new_pic = Nothing
        g = Nothing

        Return retval
    End Function

    Private Sub SaveImage(ByVal image As Image, ByVal szFileName As String, ByVal lCompression As Long)
        Dim parameters As New System.Drawing.Imaging.EncoderParameters(1)
        parameters.Param(0) = New System.Drawing.Imaging.EncoderParameter(System.Drawing.Imaging.Encoder.Quality, lCompression)

        Dim jpegEncoder As System.Drawing.Imaging.ImageCodecInfo = GetEncoderInfo("image/jpeg")
        image.Save(szFileName, jpegEncoder, parameters)

        parameters = Nothing
        jpegEncoder = Nothing
    End Sub

    Private Function GetEncoderInfo(ByVal mimeType As String) As System.Drawing.Imaging.ImageCodecInfo
        Dim encoders() As System.Drawing.Imaging.ImageCodecInfo

        encoders = System.Drawing.Imaging.ImageCodecInfo.GetImageEncoders()

        Dim i As Integer
        For i = 0 To encoders.Length
            If encoders(i).MimeType() = mimeType Then
                Return encoders(i)
            End If
        Next

        Return Nothing

    End Function

    Private Sub ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim continue_loop As Object = True
    End Sub
End Class
End Namespace
