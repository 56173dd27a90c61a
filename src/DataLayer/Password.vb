Namespace Passwordstate

    Public NotInheritable Class Password

        ''' <summary>
        ''' The signed-in user's rows of the ACL of the record whose ID is Parameters(0), given
        ''' directly or through a security group.
        ''' </summary>
        Public Shared Function QueryPasswordsACLForUser(ByVal Parameters() As String) As DataTable
            Dim SQL As String = "SELECT PasswordsACL.Permissions FROM [PasswordsACL] "
            SQL += "LEFT JOIN [SecurityGroupsMembership] ON SecurityGroupsMembership.SecurityGroupID = PasswordsACL.SecurityGroupID "
            SQL += "WHERE (PasswordsACL.PasswordID = @PasswordID) AND (PasswordsACL.UserID = @UserID OR SecurityGroupsMembership.UserID = @UserID)"
            Dim command As SqlCommand = Database.NewCommand(SQL)
            command.Parameters.AddWithValue("@PasswordID", Parameters(0))
            command.Parameters.AddWithValue("@UserID", HttpContext.Current.Session("UserID"))
            Return Database.QueryTable(command)
        End Function

    End Class

End Namespace
