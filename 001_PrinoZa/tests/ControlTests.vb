' The outside controls on the program's own forms: the PowerPacks lines of a CustomField.
Public Class ControlTests

    <Fact>
    Sub StartGroupFieldDrawsItsGroupLines()
        Dim host As New Form With {.Width = 700, .Height = 300, .StartPosition = FormStartPosition.Manual, .Location = New Point(0, 0)}
        Dim field As New CustomField With {.Width = 600}
        host.Controls.Add(field)
        host.Show()
        field.Type = "Start Group"
        Application.DoEvents()
        Dim bmp As New Bitmap(field.Width, field.Height)
        Using g = Graphics.FromImage(bmp)
            g.CopyFromScreen(field.PointToScreen(Point.Empty), Point.Empty, bmp.Size)
        End Using
        host.Close()
        ' LineShape3, the group's left edge, runs down at x = 10 in black; beside it is the field's back colour.
        Assert.Equal(Color.Black.ToArgb(), bmp.GetPixel(10, field.Height \ 2).ToArgb())
        Assert.NotEqual(Color.Black.ToArgb(), bmp.GetPixel(20, field.Height \ 2).ToArgb())
    End Sub

End Class
