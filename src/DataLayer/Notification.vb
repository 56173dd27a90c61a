Namespace Passwordstate

    Public NotInheritable Class Notification

        Public Shared Function QueryIfUserHasExistingNotification(ByVal NotificationType As String, ByVal UserID As String) As Boolean
            Dim command As SqlCommand = Database.NewCommand("SELECT COUNT(*) FROM [Notifications] WHERE [NotificationType] = @NotificationType AND [UserID] = @UserID")
            command.Parameters.AddWithValue("@NotificationType", NotificationType)
            command.Parameters.AddWithValue("@UserID", UserID)
            ' COUNT(*) always returns one row, so ExecuteScalar yields a number and never Nothing;
            ' 0 matching rows gives False, 1 or more gives True.
            Return CInt(Database.ExecuteScalar(command)) > 0
        End Function

        ''' <summary>
        ''' Adds a row even if one of the same type already exists for the user; the check for an
        ''' existing one is QueryIfUserHasExistingNotification, which runs as a separate command.
        ''' </summary>
        Public Shared Sub AddNotification(ByVal NotificationType As String, ByVal UserID As String, ByVal ItemID As String)
            Dim command As SqlCommand = Database.NewCommand("INSERT INTO [Notifications] ([NotificationType], [UserID], [ItemID], [DateAdded]) VALUES (@NotificationType, @UserID, @ItemID, GETDATE())")
            command.Parameters.AddWithValue("@NotificationType", NotificationType)
            command.Parameters.AddWithValue("@UserID", UserID)
            command.Parameters.AddWithValue("@ItemID", ItemID)
            Database.ExecuteScalar(command)
        End Sub

    End Class

End Namespace
