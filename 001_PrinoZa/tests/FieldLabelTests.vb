' A CustomField's caption stays readable where the field sends it behind its PowerPacks lines.
Public Class FieldLabelTests

    <Fact>
    Sub StartGroupCaptionShowsUnderItsLines()
        Dim host As New Form With {.Width = 700, .Height = 300, .StartPosition = FormStartPosition.Manual, .Location = New Point(0, 0)}
        Dim field As New CustomField With {.Width = 600}
        host.Controls.Add(field)
        host.Show()
        field.Type = "Start Group"
        field.txtLabel.Text = "Address"
        Application.DoEvents()
        Dim r As Rectangle = field.Label1.Bounds
        Dim bmp As New Bitmap(r.Width, r.Height)
        Using g = Graphics.FromImage(bmp)
            g.CopyFromScreen(field.PointToScreen(r.Location), Point.Empty, bmp.Size)
        End Using
        host.Close()
        ' The caption, which the field sent behind its lines, is drawn in the label's fore colour somewhere in its bounds.
        Dim ink As Integer = field.Label1.ForeColor.ToArgb()
        Assert.Contains(ink, From x In Enumerable.Range(0, r.Width) From y In Enumerable.Range(0, r.Height) Select bmp.GetPixel(x, y).ToArgb())
    End Sub

End Class
