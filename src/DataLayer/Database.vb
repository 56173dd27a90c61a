Namespace Passwordstate

    ''' <summary>
    ''' Runs the data layer's commands on the database named by PasswordstateConnectionString.
    ''' </summary>
    Friend NotInheritable Class Database

        Public Shared Function NewCommand(ByVal SQL As String) As SqlCommand
            Return New SqlCommand(SQL, New SqlConnection(ConfigurationManager.ConnectionStrings("PasswordstateConnectionString").ConnectionString))
        End Function

        Public Shared Function QueryTable(ByVal command As SqlCommand) As DataTable
            Dim dt As New DataTable
            Using command.Connection
                Dim adapter As New SqlDataAdapter(command)
                adapter.Fill(dt)
            End Using
            Return dt
        End Function

        ''' <summary>
        ''' The signed-in user's rows (column Permissions) of an ACL table for the item whose key is ID,
        ''' given to the user directly or through a security group.
        ''' </summary>
        Public Shared Function QueryUserACL(ByVal ACLTable As String, ByVal KeyColumn As String, ByVal ID As String) As DataTable
            Dim SQL As String = "SELECT " & ACLTable & ".Permissions FROM [" & ACLTable & "] "
            SQL += "LEFT JOIN [SecurityGroupsMembership] ON SecurityGroupsMembership.SecurityGroupID = " & ACLTable & ".SecurityGroupID "
            SQL += "WHERE (" & ACLTable & "." & KeyColumn & " = @ID) AND (" & ACLTable & ".UserID = @UserID OR SecurityGroupsMembership.UserID = @UserID)"
            Dim command As SqlCommand = NewCommand(SQL)
            command.Parameters.AddWithValue("@ID", ID)
            command.Parameters.AddWithValue("@UserID", HttpContext.Current.Session("UserID"))
            Return QueryTable(command)
        End Function

        Public Shared Function ExecuteScalar(ByVal command As SqlCommand) As Object
            Using command.Connection
                command.Connection.Open()
                Return command.ExecuteScalar()
            End Using
        End Function

    End Class

End Namespace
