' The global reports over a date range, March 2026, with records before it, in it and after it.
Public Class ReportRangeTests

    ''' <summary>
    ''' ReportTests' database (Bruno Clarke, a record of today) with client Carla Diaz (on file since 1 January), the resource
    ''' Food parcel (10 in for 100.00 on 1 February, 5 in for 25.00 on 15 March) and Emergency Relief
    ''' records that give it out: Bruno on 10 March (1, 20.00), Carla on 31 March at 16:00 (2, 30.00)
    ''' and on 28 February (4, 40.00). Then March 2026 is chosen in the settings dialog of report
    ''' ReportID of Service.
    ''' </summary>
    Private Shared Sub ChooseMarchOnTwoClients(Service As String, ReportID As Long)
        ReportTests.NewDatabaseWithClientAndService()
        Dim Emp As String = CStr(gEmployeeID)
        ReportTests.AddRow("tclientdetails", 30003, "*f_c4f58ac347409", "Carla", "*f_c4f58b67f8629", "Diaz", "date", "2026-01-01 09:00:00", "emp_id", Emp, "client_type", "1")
        ReportTests.AddRow("tlink_client", 2, "group_id", "50003", "client_id", "30003")
        Dim Records() As String = {"2026-03-10 10:00:00 30001 50001 1 20", "2026-03-31 16:00:00 30003 50003 2 30", "2026-02-28 16:00:00 30003 50003 4 40"}
        For i As Integer = 0 To 2
            Dim r() As String = Split(Records(i))
            ReportTests.AddRow("cid_c4f8151a57020", 41001 + i, "date", r(0) & " " & r(1), "emp_id", Emp, "client_id", r(2), "group_id", "4100" & (i + 3) \ 2,
                               "shared_id", r(3), "*f_c4f7ef9720280", "Food parcel", "f_c4f7f1e2555a0", r(4), "f_c4f7f54882000", r(5))
        Next
        ExeQuery("Create Table tresources (id INTEGER PRIMARY KEY,date NUMERIC,mod_date NUMERIC,resourcename)")
        ReportTests.AddRow("tresources", 1, "*resourcename", "Food parcel")
        ReportTests.AddRow("tadjustments", 1, "date", "2026-02-01 09:00:00", "*resource", "Food parcel", "qtyin", "10", "qtyout", "0", "credit", "100", "debit", "0")
        ReportTests.AddRow("tadjustments", 2, "date", "2026-03-15 09:00:00", "*resource", "Food parcel", "qtyin", "5", "qtyout", "0", "credit", "25", "debit", "0")
        ResetReport()
        Forms.frmNote.ReportID = ReportID
        Forms.frmNote.Service = Service
        With Forms.frmReportGenSettings
            .ServiceName = Service
            .Show()
            .StartDate.Value = #3/1/2026#
            .chkEndDate.Checked = True
            .EndDate.Value = #3/31/2026#
            .btnOK.PerformClick()
        End With
    End Sub

    ''' <summary>Services report, Statistics: the two March records, of two clients; Carla, on file since January, is an existing client.</summary>
    <Fact>
    Sub ServicesStatisticsCountOnlyTheRecordsOfTheRange()
        ChooseMarchOnTwoClients("cid_c4f8151a57020", -100)
        GenerateAutoReportStats(New WebBrowser, "cid_c4f8151a57020")
        Assert.Contains("reporting period:" & vbTab & vbTab & "2</p>", gExcelReport)
        Assert.Contains("New Clients:" & vbTab & vbTab & "1&nbsp;&nbsp;&nbsp;  Existing Clients:" & vbTab & "1</p>", gExcelReport)
        Dim Amount As String = gExcelReport.Substring(gExcelReport.IndexOf("<b>Amount</b>"))
        ' Occurrences, non-zero, total, min, max, average and standard deviation of 20.00 and 30.00.
        Assert.Contains("<td align=""Left"">2</td><td align=""Left"">2</td><td align=""Right"">50.00</td><td align=""Right"">20.00</td><td align=""Right"">30.00</td><td align=""Right"">25.00</td><td align=""Right"">5.00</td>", Amount)
    End Sub

    ''' <summary>Resources, Summary: the opening balance from before March, March's movement, the closing balance and the totals.</summary>
    <Fact>
    Sub ResourceSummaryTotalsTheRangesMovement()
        ChooseMarchOnTwoClients("Resource Summary", -880)
        GenerateResourceSummary(New WebBrowser)
        Dim Cell As String = "</td><td align=""Right"">", Gap As String = Cell & "&nbsp;"
        ' Opening: 10 in less 4 out, 100.00 credit less 40.00 debit; closing: 6 + 5 - 3, 60.00 + 25.00 - 50.00.
        Assert.Contains("Opening" & Gap & Gap & Cell & "6" & Gap & Gap & Cell & JStrC(60) & "</td>", gExcelReport)
        Assert.Contains("&nbsp;" & Cell & "5" & Cell & "3" & Cell & "2" & Cell & JStrC(50) & Cell & JStrC(25) & Cell & JStrC(-25) & "</td>", gExcelReport)
        Assert.Contains("Closing" & Gap & Gap & Cell & "8" & Gap & Gap & Cell & JStrC(35) & "</td>", gExcelReport)
        Assert.Contains("Qty In: 5</p><p align=""left"" class=""SubHeading"">Qty Out: 3</p><p align=""left"" class=""SubHeading"">Quantity: 2</p><p align=""left"" class=""SubHeading"">Debit: " & JStrC(50), gExcelReport)
    End Sub

End Class
