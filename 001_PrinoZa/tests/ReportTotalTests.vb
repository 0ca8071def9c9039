' A drop-down field's table in the global reports.
Public Class ReportTotalTests

    <Fact>
    Sub DropDownTableCountsAClientOnceAndTotalsOnce()
        NewLocalDatabase()
        ExeQuery("Create Table tclientdetails (id INTEGER PRIMARY KEY,date NUMERIC,mod_date NUMERIC,bool_op,f_gender)")
        InputClear("tclientdetails")
        InputAdd("Male", "f_gender", 0)
        InputUpdate(30001, True)
        InputClear("tgservice")
        InputAdd(DateTimeNow(), "date", 0)
        InputAdd("30001", "client_id", 0)
        InputUpdate(40001, True)
        ResetReport()
        gReportStartDate = Format(Today, "yyyy-MM-dd")
        gReportEndDate = gReportStartDate & " 23:59:59"
        Dim lv As New ListView
        MakeDropdownList(False, 0, "Gender", "f_gender", 0, "", lv, False, New List(Of Long) From {30001}, New List(Of Long))
        Assert.Equal("NIL 0|Male 1|Total 1", String.Join("|", lv.Items.Cast(Of ListViewItem).Select(Function(i) i.Text & " " & i.SubItems(1).Text)))
    End Sub

End Class
