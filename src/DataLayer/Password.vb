Namespace Passwordstate

    Public NotInheritable Class Password

        ''' <summary>
        ''' The signed-in user's rows of the ACL of the record whose ID is Parameters(0), given
        ''' directly or through a security group.
        ''' </summary>
        Public Shared Function QueryPasswordsACLForUser(ByVal Parameters() As String) As DataTable
            Return Database.QueryUserACL("PasswordsACL", "PasswordID", Parameters(0))
        End Function

    End Class

End Namespace
