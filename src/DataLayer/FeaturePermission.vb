Namespace Passwordstate

    Public NotInheritable Class FeaturePermission

        ''' <summary>The users granted the feature.</summary>
        Public Shared Function QueryAllUsersByFeatureAccess(ByVal Feature As String) As DataTable
            ' The inner join drops any permission row whose UserID has no account, and with no
            ' DISTINCT a user granted the feature twice is listed twice.
            Dim SQL As String = "SELECT UserAccounts.UserID, UserAccounts.FirstName, UserAccounts.EmailAddress FROM [FeaturePermissions] "
            SQL += "INNER JOIN [UserAccounts] ON UserAccounts.UserID = FeaturePermissions.UserID WHERE FeaturePermissions.Feature = @Feature"
            Dim command As SqlCommand = Database.NewCommand(SQL)
            ' An unknown feature gives an empty table, not an error.
            command.Parameters.AddWithValue("@Feature", Feature)
            Return Database.QueryTable(command)
        End Function

    End Class

End Namespace
