Public Class Form1Tests

    <Fact>
    Public Sub ResizeWritesNumberedJpegsFittedBesideTheOriginals()
        Dim dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Dim tall As String = Path.Combine(dir, "a", "tall.png")
        Dim wide As String = Path.Combine(dir, "b", "wide.bmp")
        Directory.CreateDirectory(Path.GetDirectoryName(tall))
        Directory.CreateDirectory(Path.GetDirectoryName(wide))
        Using bitmap As New Bitmap(1500, 2000)
            bitmap.Save(tall, ImageFormat.Png)
        End Using
        Using bitmap As New Bitmap(800, 600)
            bitmap.Save(wide, ImageFormat.Bmp)
        End Using
        Dim form As New Resizer.Form1()
        form.Show()
        form.TextBoxFileList.Lines = New String() {tall, wide}
        Dim message As String = Nothing
        ' The closing message box is modal: the timer reads and closes it.
        Dim closer As New Timer() With {.Interval = 10}
        AddHandler closer.Tick, Sub()
                                    For Each window As Form In New ArrayList(Application.OpenForms)
                                        If window IsNot form AndAlso window.Visible Then
                                            message = CStr(window.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(window))
                                            window.Close()
                                        End If
                                    Next
                                End Sub
        closer.Start()

        form.ButtonOK.PerformClick()

        closer.Stop()
        form.Close()
        For Each expected As Object() In {New Object() {Path.Combine(dir, "a", "Small-01.jpg"), New Size(300, 400)},
                                          New Object() {Path.Combine(dir, "b", "Small-02.jpg"), New Size(500, 375)}}
            Using written As Image = Image.FromFile(CStr(expected(0)))
                Assert.Equal(ImageFormat.Jpeg.Guid, written.RawFormat.Guid)
                Assert.Equal(CType(expected(1), Size), written.Size)
            End Using
        Next
        Assert.StartsWith("The resizing of 2 files took", message)
        Directory.Delete(dir, True)
    End Sub

End Class
