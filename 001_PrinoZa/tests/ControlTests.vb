' The outside controls on the program's own forms: the PowerPacks lines of a CustomField, and its
' caption, which the field sends behind those lines, still readable.
Public Class ControlTests

    ''' <summary>A Start Group field captioned Label on a shown form: the screen image of the part
    ''' Area picks (in the field's coordinates); the form is closed again.</summary>
    Private Shared Function StartGroupImage(Label As String, Area As Func(Of CustomField, Rectangle), ByRef Field As CustomField) As Bitmap
        Dim host As New Form With {.Width = 700, .Height = 300, .StartPosition = FormStartPosition.Manual, .Location = New Point(0, 0)}
        Field = New CustomField With {.Width = 600}
        host.Controls.Add(Field)
        host.Show()
        Field.Type = "Start Group"
        Field.txtLabel.Text = Label
        Application.DoEvents()
        Dim r As Rectangle = Area(Field)
        StartGroupImage = New Bitmap(r.Width, r.Height)
        Using g = Graphics.FromImage(StartGroupImage)
            g.CopyFromScreen(Field.PointToScreen(r.Location), Point.Empty, r.Size)
        End Using
        host.Close()
    End Function

    <Fact>
    Sub StartGroupFieldDrawsItsGroupLines()
        Dim field As CustomField = Nothing
        Dim bmp As Bitmap = StartGroupImage("", Function(f) New Rectangle(Point.Empty, f.Size), field)
        ' LineShape3, the group's left edge, runs down at x = 10 in black; beside it is the field's back colour.
        Assert.Equal(Color.Black.ToArgb(), bmp.GetPixel(10, field.Height \ 2).ToArgb())
        Assert.NotEqual(Color.Black.ToArgb(), bmp.GetPixel(20, field.Height \ 2).ToArgb())
    End Sub

    <Fact>
    Sub StartGroupCaptionShowsUnderItsLines()
        Dim field As CustomField = Nothing
        Dim bmp As Bitmap = StartGroupImage("Address", Function(f) f.Label1.Bounds, field)
        Dim r As Rectangle = field.Label1.Bounds
        ' The caption is drawn in the label's fore colour somewhere in its bounds.
        Dim ink As Integer = field.Label1.ForeColor.ToArgb()
        Assert.Contains(ink, From x In Enumerable.Range(0, r.Width) From y In Enumerable.Range(0, r.Height) Select bmp.GetPixel(x, y).ToArgb())
    End Sub

End Class
