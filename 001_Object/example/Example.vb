' Calls the Object library as a caller does:
'   Example insert|update USER PASSWORD AUTHORITY, Example delete USER, Example password
Module Example
    Sub Main(ByVal args As String())
        Select Case args(0)
            Case "insert" : Console.WriteLine(New USERS(args(1), args(2), args(3)).DoInsert())
            Case "update" : Console.WriteLine(New USERS(args(1), args(2), args(3)).DoUpdate())
            Case "delete" : Console.WriteLine(New USERS(args(1), "", 0).DoDelete())
            Case "password" : Console.WriteLine(USERS.GetPassword())
        End Select
    End Sub
End Module
