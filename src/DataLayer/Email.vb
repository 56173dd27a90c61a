Namespace Passwordstate

    Public NotInheritable Class Email

        ''' <summary>Stores an email in the queue, to be sent later.</summary>
        Public Shared Sub QueueEmail(ByVal EmailType As String, ByVal UserID As String, ByVal EmailAddress As String, ByVal FirstName As String, ByVal CCAddress As String, ByVal BCCAddress As String, ByVal ReplyToAddress As String, ByVal Subject As String, ByVal AttachmentPath As String, ByVal Body As String, ByVal PasswordListID As String, ByVal PasswordID As String)
            ' Each @name is bound by name below, so the order of the AddWithValue calls doesn't
            ' matter, but every placeholder needs one; DateQueued comes from the database server's
            ' clock.
            Dim SQL As String = "INSERT INTO [EmailQueue] ([EmailType], [UserID], [EmailAddress], [FirstName], [CCAddress], [BCCAddress], [ReplyToAddress], [Subject], [AttachmentPath], [Body], [PasswordListID], [PasswordID], [DateQueued]) "
            SQL += "VALUES (@EmailType, @UserID, @EmailAddress, @FirstName, @CCAddress, @BCCAddress, @ReplyToAddress, @Subject, @AttachmentPath, @Body, @PasswordListID, @PasswordID, GETDATE())"
            Dim command As SqlCommand = Database.NewCommand(SQL)
            ' An argument of Nothing leaves its parameter without a value, which SqlClient doesn't
            ' send, so the INSERT fails; an empty string is stored as an empty string.
            command.Parameters.AddWithValue("@EmailType", EmailType)
            command.Parameters.AddWithValue("@UserID", UserID)
            command.Parameters.AddWithValue("@EmailAddress", EmailAddress)
            command.Parameters.AddWithValue("@FirstName", FirstName)
            command.Parameters.AddWithValue("@CCAddress", CCAddress)
            command.Parameters.AddWithValue("@BCCAddress", BCCAddress)
            command.Parameters.AddWithValue("@ReplyToAddress", ReplyToAddress)
            command.Parameters.AddWithValue("@Subject", Subject)
            command.Parameters.AddWithValue("@AttachmentPath", AttachmentPath)
            command.Parameters.AddWithValue("@Body", Body)
            command.Parameters.AddWithValue("@PasswordListID", PasswordListID)
            command.Parameters.AddWithValue("@PasswordID", PasswordID)
            ' ExecuteScalar only runs the INSERT here: its result, Nothing for a statement with no
            ' result set, is discarded, and the command's connection is closed when it returns.
            Database.ExecuteScalar(command)
        End Sub

    End Class

End Namespace
