Namespace Passwordstate

    Public NotInheritable Class PasswordList

        ''' <summary>The Password List whose ID is Parameters(0).</summary>
        Public Shared Function QueryPasswordLists(ByVal Parameters() As String) As DataTable
            ' Only Parameters(0) is read; an empty array throws IndexOutOfRangeException, and an
            ' unknown ID gives a table with no rows.
            Dim command As SqlCommand = Database.NewCommand("SELECT * FROM [PasswordLists] WHERE [PasswordListID] = @PasswordListID")
            command.Parameters.AddWithValue("@PasswordListID", Parameters(0))
            Return Database.QueryTable(command)
        End Function

        ''' <summary>
        ''' The signed-in user's rows of the list's ACL, given directly or through a security group.
        ''' </summary>
        Public Shared Function CheckPasswordListFolderPermission(ByVal PasswordListID As String) As DataTable
            ' An empty table means no grant; several rows can come back, one per direct grant or
            ' matching group membership, each with its own Permissions.
            Return Database.QueryUserACL("PasswordListsACL", "PasswordListID", PasswordListID)
        End Function

        ''' <summary>
        ''' Stores the signed-in user's request and returns its ID. Empty dates are stored as NULL.
        ''' </summary>
        Public Shared Function RequestPasswordListAccess(ByVal PasswordListID As String, ByVal PasswordList As String, ByVal Description As String, ByVal PasswordID As String, ByVal PasswordTitle As String, ByVal Reason As String, ByVal Permissions As String, ByVal NoApprovers As String, ByVal StartDate As Object, ByVal ExpiryDate As Object) As String
            ' The batch runs the INSERT, which yields no result set, then SELECT SCOPE_IDENTITY(),
            ' so ExecuteScalar reads the new request's identity from the SELECT.
            Dim SQL As String = "INSERT INTO [AccessRequests] ([UserID], [PasswordListID], [PasswordList], [Description], [PasswordID], [PasswordTitle], [Reason], [Permissions], [NoApprovers], [StartDate], [ExpiryDate], [RequestDate]) "
            SQL += "VALUES (@UserID, @PasswordListID, @PasswordList, @Description, @PasswordID, @PasswordTitle, @Reason, @Permissions, @NoApprovers, @StartDate, @ExpiryDate, GETDATE()); SELECT SCOPE_IDENTITY()"
            Dim command As SqlCommand = Database.NewCommand(SQL)
            ' The user comes from the session, not from an argument; with no UserID in the session
            ' the value is Nothing, SqlClient doesn't send the parameter and the INSERT fails.
            command.Parameters.AddWithValue("@UserID", HttpContext.Current.Session("UserID"))
            command.Parameters.AddWithValue("@PasswordListID", PasswordListID)
            command.Parameters.AddWithValue("@PasswordList", PasswordList)
            command.Parameters.AddWithValue("@Description", Description)
            command.Parameters.AddWithValue("@PasswordID", PasswordID)
            command.Parameters.AddWithValue("@PasswordTitle", PasswordTitle)
            command.Parameters.AddWithValue("@Reason", Reason)
            command.Parameters.AddWithValue("@Permissions", Permissions)
            command.Parameters.AddWithValue("@NoApprovers", NoApprovers)
            ' If(StartDate, DBNull.Value) keeps a given date and turns Nothing into DBNull.Value,
            ' which SqlClient sends as NULL; a value of Nothing would not be sent at all.
            command.Parameters.AddWithValue("@StartDate", If(StartDate, DBNull.Value))
            command.Parameters.AddWithValue("@ExpiryDate", If(ExpiryDate, DBNull.Value))
            ' SCOPE_IDENTITY() returns a decimal, so an identity of 42 comes back as "42"; that
            ' string is the AccessRequestID that AddAccessRequestApprovers takes.
            Return Database.ExecuteScalar(command).ToString
        End Function

        ''' <summary>
        ''' Each call adds one approver row, with no check for an existing one; AccessRequestID is
        ''' the string RequestPasswordListAccess returns.
        ''' </summary>
        Public Shared Sub AddAccessRequestApprovers(ByVal AccessRequestID As String, ByVal UserID As String)
            Dim command As SqlCommand = Database.NewCommand("INSERT INTO [AccessRequestApprovers] ([AccessRequestID], [UserID]) VALUES (@AccessRequestID, @UserID)")
            command.Parameters.AddWithValue("@AccessRequestID", AccessRequestID)
            command.Parameters.AddWithValue("@UserID", UserID)
            Database.ExecuteScalar(command)
        End Sub

        Public Shared Function ReturnTreePath(ByVal PasswordListID As String) As String
            Dim command As SqlCommand = Database.NewCommand("SELECT [TreePath] FROM [PasswordLists] WHERE [PasswordListID] = @PasswordListID")
            command.Parameters.AddWithValue("@PasswordListID", PasswordListID)
            ' A list that doesn't exist makes ExecuteScalar return Nothing, which & "" turns into
            ' an empty string.
            Return Database.ExecuteScalar(command) & ""
        End Function

    End Class

End Namespace
