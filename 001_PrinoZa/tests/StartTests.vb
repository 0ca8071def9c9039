' Job 1 and 2: the first run creates the database and the first administrator; login accepts that
' user's password and refuses a wrong one.
Public Class StartTests

    <Fact>
    Sub FirstRunCreatesAdministratorWhoCanLogIn()
        NewLocalDatabase()
        AddAdministrator("admin", "secret1")
        Assert.Equal(1, GetTotal("temployee WHERE username='" & InputEncrypt("admin", 2) & "'"))
        Assert.Equal(0, CInt(CheckLogin("admin", "wrong")))
        Assert.Equal(1, CInt(CheckLogin("admin", "secret1")))
        Assert.True(gEmployeeID > 0)
        Assert.Equal(1L, gAccessLevel)
    End Sub

End Class
