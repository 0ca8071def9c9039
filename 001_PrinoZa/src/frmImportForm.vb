''' <summary>
''' Lets the user pick service modules from a server-side catalogue and import them. Load requests
''' the category and form lists and keeps the forms in FormList and TotalForms, which the other
''' handlers then read. Choosing a category fills the checklist with the names of that category's
''' forms. Import turns each checked name back into a form ID through FindID, using the currently
''' selected category, and passes it to ImportForm. It then closes the form.
''' </summary>
Public Class frmImportForm
    Dim nFID As String
    Dim ListName As String

    Public Structure xForm
        Dim FormName As String
        Dim FormID As String
        Dim Category As String
    End Structure
    Dim FormList() As xForm
    Dim TotalForms As Integer
    ''' <summary>
    ''' If the reply's OK value is not "1", both lists stay empty and TotalForms stays 0, so the
    ''' later loops over FormList do nothing.
    ''' </summary>
    Private Sub frmSelectForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        Dim resp As String
        Dim Count As Integer
        Dim i As Integer

        ' Matches the checklist's height to the category list beside it.
        chkServiceModules.Height = lstCategories.Height
        Count = 0

        lstCategories.Items.Clear()
        chkServiceModules.Items.Clear()
        ' The request carries gRSID in hex with the spaces removed, and the reply is parsed by key
        ' with InputGetFromString.
        resp = GetServerResponse(gMainSite + "gcd_importforms.php?rc=&idrs=" + NoSpace(ToHex(gRSID)))
        If InputGetFromString(resp, "OK") = "1" Then
            ' Keys are numbered from zero. For example, TotalCategory=3 reads Category0, Category1
            ' and Category2.
            Count = Val(InputGetFromString(resp, "TotalCategory"))
            For i = 0 To Count - 1
                lstCategories.Items.Add(InputGetFromString(resp, "Category" + JStrL(i)))
            Next i
            TotalForms = Val(InputGetFromString(resp, "TotalForms"))
            ' ReDim's bound is inclusive, so 2 forms give 3 slots, and only slots 0 and 1 are
            ' filled.
            ReDim FormList(TotalForms)
            For i = 0 To TotalForms - 1
                FormList(i).FormName = InputGetFromString(resp, "FormName" + JStrL(i))
                FormList(i).FormID = InputGetFromString(resp, "FormID" + JStrL(i))
                FormList(i).Category = InputGetFromString(resp, "FormCategory" + JStrL(i))
            Next i
        End If
    End Sub
    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        On Error Resume Next
        LaunchHelp("h_importservicemodule.html", "")
    End Sub

    ''' <summary>
    ''' Rebuilds the checklist for the chosen category. The loop keeps the last selected index, and
    ''' with nothing selected the filter is "".
    ''' </summary>
    Private Sub lstCategories_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstCategories.SelectedIndexChanged
        On Error Resume Next
        Dim i As Integer
        Dim ItemID As String
        Dim ItemSelected As String
        ItemSelected = ""
        With lstCategories.SelectedIndices
            For Each i In .Cast(Of Integer)()
                ItemSelected = lstCategories.Items(i)
            Next i
        End With
        ' Cleared first so that checked items from the previous category do not remain.
        chkServiceModules.Items.Clear()
        For i = 0 To TotalForms - 1
            If FormList(i).Category = ItemSelected Then
                chkServiceModules.Items.Add(FormList(i).FormName)
            End If
        Next i
    End Sub
    ''' <summary>
    ''' Returns the ID of the first form with this name in the selected category, so duplicate
    ''' names in that category resolve to that first ID. Returns "" when no name matches.
    ''' </summary>
    Function FindID(ByVal Name As String)
        On Error Resume Next
        Dim i As Integer
        Dim ItemSelected As String
        ItemSelected = ""
        ' Reads the selected category again, so the ID is looked up within the same category that
        ' filled the checklist.
        For Each i In lstCategories.SelectedIndices.Cast(Of Integer)()
            ItemSelected = lstCategories.Items(i)
        Next i
        For i = 0 To TotalForms - 1
            If FormList(i).FormName = Name And FormList(i).Category = ItemSelected Then
                FindID = FormList(i).FormID
                Exit Function
            End If
        Next i
        FindID = ""
    End Function

    ''' <summary>
    ''' Each checked name is resolved through FindID within the selected category. The form closes
    ''' after the loop whether or not any item was checked.
    ''' </summary>
    Private Sub btnImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImport.Click
        On Error Resume Next
        Dim i As Integer
        For i = 0 To chkServiceModules.Items.Count - 1
            If chkServiceModules.GetItemChecked(i) = True Then
                ImportForm("", FindID(chkServiceModules.Items(i)), "", False)
            End If
        Next i
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        On Error Resume Next
        Me.Close()
    End Sub
End Class
