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

        Public Shared Function ExecuteScalar(ByVal command As SqlCommand) As Object
            Using command.Connection
                command.Connection.Open()
                Return command.ExecuteScalar()
            End Using
        End Function

    End Class

End Namespace
