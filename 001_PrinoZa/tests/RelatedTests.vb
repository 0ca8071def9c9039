' Related clients. A client related to another joins that client's group, and the
' records shared with its old group follow it there.
Public Class RelatedTests

    <Fact>
    Sub ClientMovedIntoAnotherClientsGroupSharesIt()
        NewDatabaseLoggedIn()
        Dim r As frmRelatedClients = Forms.frmRelatedClients
        gClientID = 1001
        Assert.True(r.CreateRelatedGroup(False))
        Dim Group As Long = r.GetLinkGroup(1001)
        gClientID = 1002
        Assert.True(r.CreateRelatedGroup(False))
        Dim OldGroup As Long = r.GetLinkGroup(1002)
        Assert.NotEqual(Group, OldGroup)
        InputClear("tgservice")
        InputAdd("1002", "client_id")
        InputAdd(JStrL(OldGroup), "shared_id")
        InputUpdate()
        r.MoveRelatedClient(1002, Group)
        Assert.Equal(Group, CLng(r.GetLinkGroup(1002)))
        Assert.Equal(2, CInt(GetTotal("tlink_client WHERE group_id='" & JStrL(Group) & "'", 0, 0, True)))
        Assert.Equal(1, CInt(GetTotal("tgservice WHERE shared_id='" & JStrL(Group) & "'", 0, 0, True)))
    End Sub

End Class
