''' <summary>
''' Runs the form's resize button against real files in a temp folder. ClickResize lists the files
''' and clicks the button, and a 10 ms timer closes the modal message box while reading its private
''' text. One test checks that each image gets a numbered JPEG, scaled to keep its aspect ratio, in
''' its own folder. The other test checks that an unloadable entry still reports a message and
''' leaves both buttons enabled.
''' </summary>
Public Class Form1Tests

    ''' <summary>Lists the files, clicks Resize and returns the text of the modal message box that a timer closes.</summary>
    Private Shared Function ClickResize(form As Resizer.Form1, ParamArray files As String()) As String
        form.Show()
        form.TextBoxFileList.Lines = files
        Dim message As String = Nothing
        Dim closer As New Timer() With {.Interval = 10}
        AddHandler closer.Tick, Sub()
                                    ' OpenForms is copied first because closing a window inside
                                    ' the loop changes the live collection being enumerated.
                                    For Each window As Form In New ArrayList(Application.OpenForms)
                                        If window IsNot form AndAlso window.Visible Then
                                            ' The box's text is read through reflection from its
                                            ' non-public msgbox_text field; message stays Nothing
                                            ' if no other window shows.
                                            message = CStr(window.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(window))
                                            window.Close()
                                        End If
                                    Next
                                End Sub
        ' The timer has to start before PerformClick, which only returns once the modal box is
        ' closed.
        closer.Start()
        form.ButtonOK.PerformClick()
        closer.Stop()
        Return message
    End Function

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
        Dim message As String = ClickResize(form, tall, wide)
        form.Close()
        ' 1500x2000 scaled by 0.2 gives 300x400, and 800x600 scaled by 0.625 gives 500x375; the
        ' numbers 01 and 02 follow the list order.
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

    <Fact>
    Public Sub AListEntryThatCannotBeLoadedLeavesTheButtonsOn()
        ' GetTempFileName creates an empty file, which can't be loaded as an image.
        Dim notes As String = Path.GetTempFileName()
        Dim form As New Resizer.Form1()

        Dim message As String = ClickResize(form, notes)

        Assert.NotNull(message)
        Assert.True(form.ButtonOK.Enabled AndAlso form.ButtonSelectFiles.Enabled)
        form.Close()
        File.Delete(notes)
    End Sub

End Class
