' Runs against the SQL Server stand-in on 127.0.0.1:1433, started by the test script.
Public Class UsersTests
    <Fact>
    Public Sub InsertUpdateDeleteReachGetPassword()
        Assert.True(New USERS("ADMIN", "latin", 4).DoInsert())
        Assert.True(New USERS("ADMİN", "secret", 4).DoInsert())
        Assert.Equal("ADMİN", New USERS("ADMİN", "secret", 4).ToString())
        Assert.Equal("secret", USERS.GetPassword())
        Assert.True(New USERS("ADMİN", "changed", 4).DoUpdate())
        Assert.Equal("changed", USERS.GetPassword())
        Assert.True(New USERS("ADMİN", "", 0).DoDelete())
        Assert.Null(USERS.GetPassword())
        Assert.True(New USERS("ADMIN", "", 0).DoDelete())
    End Sub

    <Fact>
    Public Sub FailedCommandReturnsFalse()
        Assert.False(New USERS(Nothing, "secret", 4).DoInsert())
    End Sub
End Class
