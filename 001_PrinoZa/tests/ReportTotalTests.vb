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
        ' The report period is today alone, from midnight to 23:59:59, so the service row dated
        ' now puts client 30001 inside it.
        gReportStartDate = Format(Today, "yyyy-MM-dd")
        gReportEndDate = gReportStartDate & " 23:59:59"
        Dim lv As New ListView
        ' Client 30001 is passed in alone, and the table is expected to read NIL 0, Male 1, Total
        ' 1: that client's gender is counted once and the total row appears once.
        MakeDropdownList(False, 0, "Gender", "f_gender", 0, "", lv, False, New List(Of Long) From {30001}, New List(Of Long))
        Assert.Equal("NIL 0|Male 1|Total 1", String.Join("|", lv.Items.Cast(Of ListViewItem).Select(Function(i) i.Text & " " & i.SubItems(1).Text)))
    End Sub

    <Fact>
    Sub TotalRowKeepsDecimalsAndThousands()
        Dim lv As New ListView
        lv.Columns.Add("Name") : lv.Columns.Add("Hours") : lv.Columns.Add("No.")
        lv.Items.Add(New ListViewItem({"A", "0.40", "1"}))
        lv.Items.Add(New ListViewItem({"B", "1,234.25", "2"}))
        ' Hours 0.40 and 1,234.25 sum to 1234.65, so the thousands comma is read as part of the
        ' number and both decimals are kept.
        AddTotals(lv)
        Assert.Equal("1234.65", lv.Items(2).SubItems(1).Text)
    End Sub

    <Fact>
    Sub AgeCountsFromTheBirthday()
        ' Someone born thirty years ago tomorrow is 29, and someone born exactly thirty years ago
        ' today is 30, so the year is added on the birthday itself.
        Assert.Equal(29, CInt(GetAgeFromDOB(Format(Today.AddYears(-30).AddDays(1), "yyyy-MM-dd"))))
        Assert.Equal(30, CInt(GetAgeFromDOB(Format(Today.AddYears(-30), "yyyy-MM-dd"))))
    End Sub

End Class
