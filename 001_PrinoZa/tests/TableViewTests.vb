' Emergency Relief records found by a service search on their amount, and cloned from the service
' grid that Table View shows for a client.
Public Class TableViewTests

    Shared Sub AddRecord(Amount As String, Quantity As String)
        Dim f As frmCustomForm = ClientTests.ShowNewRecordForm(2, "cid_c4f8151a57020")
        ClientTests.Field(f, "Resource").SetValue("Food voucher")
        ClientTests.Field(f, "Amount").SetValue(Amount)
        ClientTests.Field(f, "Quantity").SetValue(Quantity)
        f.btnSave.PerformClick()
    End Sub

    <Fact>
    Sub ServiceSearchByAmountFindsTheRecordsInRange()
        ClientTests.NewClient("Ann", "Lee")
        AddRecord("50", "2")
        AddRecord("30", "1")
        Dim host As New Form With {.IsMdiContainer = True}
        host.Show()
        Forms.frmFind.MdiParent = host
        ShowSearchForm(2, "cid_c4f8151a57020", 0, 0)
        Dim Amount As CustomField = ClientTests.Field(Forms.frmFind, "Amount")
        Amount.txtMin.Text = "1"
        Forms.frmFind.ClickFind()
        Assert.Equal(2, Forms.frmFind.lvResults.Items.Count)
        Amount.txtMin.Text = "40"
        Amount.txtMax.Text = "100"
        Forms.frmFind.ClickFind()
        Dim Column As Integer = Forms.frmFind.lvResults.Columns.Cast(Of ColumnHeader).Select(Function(c) c.Text).ToList().IndexOf("Amount")
        Assert.Equal("50.00", Forms.frmFind.lvResults.Items.Cast(Of ListViewItem).Single().SubItems(Column).Text)
        Forms.frmFind.Hide()
        host.Dispose()
    End Sub

    ''' <summary>Table View of the clients named Lee (searched as Table View searches), with Emergency Relief
    ''' chosen for its service grid; Work done there.</summary>
    Shared Sub InTableView(Work As Action)
        Dim host As New Form With {.IsMdiContainer = True}
        host.Show()
        Forms.frmFind.MdiParent = host
        ShowSearchForm(1, "tclientdetails", 0, 0)
        ClientTests.Field(Forms.frmFind, "Last Name").SetValue("Lee")
        Forms.frmEditMode = Nothing ' a new window, as the earlier test's kept its service
        Forms.frmFind.ClickFind(True)
        Forms.frmEditMode.ModeAddClient = 0
        Forms.frmEditMode.Show()
        Forms.frmEditMode.cmbService.Text = "Emergency Relief"
        Work()
        Forms.frmEditMode.Hide()
        Forms.frmFind.Hide()
        host.Dispose()
    End Sub

    ''' <summary>Table View of two clients with a record each: the row entered lists its own client's records.</summary>
    <Fact>
    Sub EnteredClientRowListsThatClientsRecords()
        ClientTests.NewClient("Ann", "Lee")
        AddRecord("50", "2")
        ClientTests.NewClient("Bob", "Lee", False)
        AddRecord("30", "1")
        InTableView(Sub()
                        With Forms.frmEditMode.DataGridView1
                            For Each Row As DataGridViewRow In .Rows
                                .CurrentCell = Row.Cells(3)
                                Dim Client As Long = Val(Row.Cells(3).Value)
                                Assert.Equal({JStrL(Client)}, Forms.frmEditMode.DataGridView2.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).Select(Function(r) JStrL(Val(r.Cells(2).Value))).ToArray())
                            Next
                            Assert.Equal(2, .Rows.Count)
                        End With
                    End Sub)
    End Sub

    <Fact>
    Sub ClonedRecordKeepsAmountQuantityAndResource()
        ClientTests.NewClient("Ann", "Lee")
        AddRecord("50", "2")
        InTableView(Sub()
                        Dim c As frmCloneRecords = Forms.frmCloneRecords
                        c.Show()
                        c.DateTimePicker1.Value = Today.AddDays(1)
                        c.btnOK.PerformClick()
                        Forms.frmMain.TimerCloneUpdate.Enabled = False ' no Table View reloads behind the test
                    End Sub)
        SelQuery("SELECT * FROM cid_c4f8151a57020 ORDER BY id DESC")
        Assert.True(CBool(slsGetRow()))
        Assert.Equal(Format(Today.AddDays(1), "yyyy-MM-dd"), Left(InputGet("date"), 10))
        Assert.Equal(50.0, Val(InputGet("f_c4f7f54882000")))
        Assert.Equal(2.0, Val(InputGet("f_c4f7f1e2555a0")))
        Assert.Equal("Food voucher", InputGet("f_c4f7ef9720280", 1))
        InputCloseSelect()
    End Sub

End Class
