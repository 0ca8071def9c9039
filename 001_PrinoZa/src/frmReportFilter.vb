''' <summary>
''' The custom filter of a report (frmReportGenSettings): the client details form and the form of
''' service IDCode, every field searchable. OK turns what was filled in into QueryClient and
''' QueryService, conditions that start with " AND ", and their text in FilterDescription.
''' </summary>
Public Class frmReportFilter
    Public IDCode As String = ""
    Public FilterDescription As String = ""
    Public QueryClient As String = ""
    Public QueryService As String = ""

    ''' <summary>
    ''' Builds both forms empty for IDCode and clears the last filter. The service page shows only
    ''' when IDCode names a service form.
    ''' </summary>
    Public Sub Preload()
        On Error Resume Next
        FilterDescription = ""
        QueryClient = ""
        QueryService = ""
        LoadFilterForm(CustomContainer1, 1, "tclientdetails")
        TabControl1.TabPages.Remove(tabService)
        If IDCode <> "tclientdetails" AndAlso LoadFilterForm(CustomContainer2, 2, IDCode) Then
            tabService.Text = CustomContainer2.CustomForm1.FormName
            TabControl1.TabPages.Add(tabService)
        End If
        TabControl1.SelectedIndex = 0
    End Sub

    Private Function LoadFilterForm(ByVal Container As CustomContainer, ByVal nType As Integer, ByVal sIDCode As String) As Boolean
        On Error Resume Next
        With Container.CustomForm1
            .DeleteAllFileds()
            .ID = 0
            .GroupID = 0
            If LoadFromDatabase(nType, sIDCode, Container.CustomForm1, "", "") = False Then Return False
            .FormLoad = True
            .FormType = nType
            ' Search mode creates no service record; the report filter shows every field.
            .FormSearch = True
            .IsCustomReportFilter = True
            .CustomSearchMode = 0
            .ClientFilterID = 1
            .LoadForm()
        End With
        Container.Reposition()
        Return True
    End Function

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        On Error Resume Next
        Dim Columns() As CustomForm.ColumnInfo = Nothing, Fields() As CustomForm.ColumnInfo = Nothing
        Dim nColumns As Long, nFields As Long
        FilterDescription = ""
        QueryClient = CustomContainer1.CustomForm1.GetCustomFilterQuery(Columns, nColumns, Fields, nFields, FilterDescription)
        QueryService = ""
        If TabControl1.TabPages.Contains(tabService) Then
            QueryService = CustomContainer2.CustomForm1.GetCustomFilterQuery(Columns, nColumns, Fields, nFields, FilterDescription)
        End If
        Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        FilterDescription = ""
        QueryClient = ""
        QueryService = ""
        Close()
    End Sub
End Class
