Imports System.Data.SqlClient

''' <summary>
''' Holds one user name, given to the constructor and readable or replaceable through MyUser.
''' </summary>
Public Class User
    Private _UserName As String
    Public Property MyUser() As String
        Get
            Return _UserName
        End Get
        Set(ByVal value As String)
            _UserName = value
        End Set
    End Property
    Public Sub New(ByVal username As String)
        _UserName = username
    End Sub
End Class

Public Class Connect

    Public ServerName As String = "."
    ''' <summary>
    ''' Every database method of USERS builds its SqlConnection from this shared string, so changing
    ''' the server, database or login here changes all of them.
    ''' </summary>
    Public Shared ReadOnly Property ConnectionStrings() As String
        Get
            Return "Data Source=.;Initial Catalog=EACS_63;user=sa;Password=YOUR_PASSWORD;connection timeout=30"
        End Get
    End Property
End Class

''' <summary>
''' Represents one Users row keyed by user name. The Do methods write the current field values and
''' open and close a fresh connection on each call.
''' </summary>
Public Class USERS
    Implements IDisposable
    Private _user, _password As String
    Private _authority As Integer
    Public Property MyUser() As String
        Get
            Return _user
        End Get
        Set(ByVal value As String)
            _user = value
        End Set
    End Property
    Public Property MyPassword() As String
        Get
            Return _password
        End Get
        Set(ByVal value As String)
            _password = value
        End Set
    End Property
    ''' <summary>
    ''' Typed as Object but stored as Integer. The setter runs CInt, so "3" stores 3, 2.5 stores 2
    ''' under banker's rounding, and non-numeric text throws InvalidCastException.
    ''' </summary>
    Public Property Myauthority() As Object
        Get
            Return _authority
        End Get
        Set(ByVal value As Object)
            _authority = CInt(value)
        End Set
    End Property
    Public Sub New()

    End Sub
    Public Sub New(ByVal user As String, ByVal password As String, ByVal authority As Integer)
        _user = user
        _password = password
        _authority = authority
    End Sub

    ''' <summary>
    ''' Only suppresses finalization, since no connection outlives a method call.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        GC.SuppressFinalize(Me)
    End Sub
    ''' <summary>
    ''' Returns the user name, so the object shows as that name wherever it is converted to text.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return _user
    End Function
    ''' <summary>
    ''' Returns True once the insert executes and False on any exception, so callers cannot tell
    ''' which failure happened.
    ''' </summary>
    Public Function DoInsert() As Boolean
        Dim Cnn As New SqlConnection(Connect.ConnectionStrings)
        Dim cmd As New SqlCommand("Insert Into Users ([user],password,authority) values (@user,@password,@authority)", Cnn)
        cmd.Parameters.Add("@user", SqlDbType.VarChar, 100).Value = _user
        cmd.Parameters.Add("@password", SqlDbType.VarChar, 100).Value = _password
        cmd.Parameters.Add("@authority", SqlDbType.Int).Value = _authority
        Try
            If Cnn.State = ConnectionState.Open Then Cnn.Close()
            Cnn.Open()
            cmd.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            Return False
        Finally
            ' Runs on both outcomes, after the return value is chosen, so the connection is
            ' released either way.
            Cnn.Close()
            Cnn.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Matches rows on _user, so the user name itself cannot be changed here. The affected row
    ''' count is ignored, so True comes back even when no row matches.
    ''' </summary>
    Public Function DoUpdate() As Boolean
        Dim Cnn As New SqlConnection(Connect.ConnectionStrings)
        Dim cmd As New SqlCommand("Update Users Set password=@password,authority=@authority where [user]=@user", Cnn)
        cmd.Parameters.Add("@user", SqlDbType.VarChar, 100).Value = _user
        cmd.Parameters.Add("@password", SqlDbType.VarChar, 100).Value = _password
        cmd.Parameters.Add("@authority", SqlDbType.Int).Value = _authority
        Try
            If Cnn.State = ConnectionState.Open Then Cnn.Close()
            Cnn.Open()
            cmd.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            Return False
        Finally
            Cnn.Close()
            Cnn.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Like DoUpdate, deletes by _user alone and returns True even when no row was removed.
    ''' </summary>
    Public Function DoDelete() As Boolean
        Dim Cnn As New SqlConnection(Connect.ConnectionStrings)
        Dim cmd As New SqlCommand("Delete From Users where [user]=@user", Cnn)
        cmd.Parameters.Add("@user", SqlDbType.VarChar, 100).Value = _user
        Try
            If Cnn.State = ConnectionState.Open Then Cnn.Close()
            Cnn.Open()
            cmd.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            Return False
        Finally
            Cnn.Close()
            Cnn.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Returns the value at ordinal 1 of the last matching row read. With no match, or on any
    ''' exception, the function result stays Nothing.
    ''' </summary>
    Public Shared Function GetPassword() As String
        Dim Cnn As New SqlConnection(Connect.ConnectionStrings)
        Dim cmd As New SqlCommand("Select * From Users Where authority=4 and [User]='ADMİN'", Cnn)
        cmd.CommandType = CommandType.Text
        Try
            If Cnn.State = ConnectionState.Open Then Cnn.Close()
            Cnn.Open()
            Dim rs As SqlDataReader = cmd.ExecuteReader
            ' Each iteration overwrites the result, so with several matching rows only the last
            ' one read survives.
            While rs.Read = True
                GetPassword = rs(1).ToString
            End While
        Catch ex As Exception

        Finally
            Cnn.Close()
            Cnn.Dispose()
        End Try
    End Function
End Class
