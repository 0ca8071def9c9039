' Stand-in for the mkc_ColorCombobox control: a small drop-down of colour swatches whose last
' entry opens the colour dialog. Only the members that PrinoZa uses are here.
Imports System.Drawing
Imports System.Windows.Forms

Namespace PrinoZa

    Public Class mkc_ColorCombobox
        Inherits UserControl

        Public Enum ColorEnum
            CustomColor
        End Enum

        Public Enum FocusStyleEnum
            IDE
        End Enum

        Public Event SelectedColorChanged(SelectedColor As Color)

        Private WithEvents cmbColors As New ComboBox()
        Private ReadOnly _colors As New List(Of Color) From {
            Color.White, Color.LightYellow, Color.Gold, Color.Orange, Color.LightSalmon, Color.Red,
            Color.Pink, Color.Violet, Color.LightBlue, Color.DeepSkyBlue, Color.Blue, Color.LightGreen,
            Color.Green, Color.Tan, Color.Silver, Color.Gray}
        Private _selectedColor As Color = Color.White
        Private _syncing As Boolean

        Public Property ColorType As ColorEnum = ColorEnum.CustomColor
        Public Property FocusStyle As FocusStyleEnum = FocusStyleEnum.IDE

        Public Sub New()
            cmbColors.DropDownStyle = ComboBoxStyle.DropDownList
            cmbColors.DrawMode = DrawMode.OwnerDrawFixed
            cmbColors.DropDownWidth = 60
            cmbColors.Dock = DockStyle.Fill
            Controls.Add(cmbColors)
            FillList()
        End Sub

        Public Property SelectedColor As Color
            Get
                Return _selectedColor
            End Get
            Set(value As Color)
                If value.ToArgb() = _selectedColor.ToArgb() Then Exit Property
                _selectedColor = value
                FillList()
                RaiseEvent SelectedColorChanged(value)
            End Set
        End Property

        ' The palette plus the selected colour when it is not one of them, then "Other...".
        Private Sub FillList()
            _syncing = True
            cmbColors.Items.Clear()
            Dim index As Integer = _colors.FindIndex(Function(c) c.ToArgb() = _selectedColor.ToArgb())
            For Each c As Color In _colors
                cmbColors.Items.Add(c)
            Next
            If index < 0 Then
                index = cmbColors.Items.Add(_selectedColor)
            End If
            cmbColors.Items.Add("...")
            cmbColors.SelectedIndex = index
            _syncing = False
        End Sub

        Private Sub cmbColors_DrawItem(sender As Object, e As DrawItemEventArgs) Handles cmbColors.DrawItem
            e.DrawBackground()
            If e.Index < 0 Then Exit Sub
            Dim item As Object = cmbColors.Items(e.Index)
            If TypeOf item Is Color Then
                Dim r As New Rectangle(e.Bounds.X + 2, e.Bounds.Y + 2, e.Bounds.Width - 5, e.Bounds.Height - 5)
                Using b As New SolidBrush(CType(item, Color))
                    e.Graphics.FillRectangle(b, r)
                End Using
                e.Graphics.DrawRectangle(Pens.Black, r)
            Else
                TextRenderer.DrawText(e.Graphics, item.ToString(), e.Font, e.Bounds, e.ForeColor)
            End If
        End Sub

        Private Sub cmbColors_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbColors.SelectedIndexChanged
            If _syncing OrElse cmbColors.SelectedIndex < 0 Then Exit Sub
            Dim item As Object = cmbColors.SelectedItem
            If TypeOf item Is Color Then
                SelectedColor = CType(item, Color)
                Exit Sub
            End If
            Using dlg As New ColorDialog()
                dlg.Color = _selectedColor
                If dlg.ShowDialog(Me) = DialogResult.OK Then SelectedColor = dlg.Color
            End Using
            FillList()
        End Sub
    End Class

End Namespace
