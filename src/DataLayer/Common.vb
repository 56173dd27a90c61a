Namespace Passwordstate

    Public NotInheritable Class Common

        ''' <summary>
        ''' Sends a browser whose session holds no signed-in user to the sign-in page, and ends the
        ''' request.
        ''' </summary>
        Public Shared Sub QuerySessionStatus(ByVal PagePath As String)
            ' Appending "" makes a missing session value (Nothing) an empty string, so an absent
            ' UserID and an empty one both count as signed out.
            If HttpContext.Current.Session("UserID") & "" = "" Then
                ' True ends the response, so the caller's code after this call doesn't run.
                HttpContext.Current.Response.Redirect("/signin.aspx", True)
            End If
        End Sub

        Public Shared Function ReturnCSSStyling() As String
            Return "<link href=""/styles.css"" rel=""stylesheet"" type=""text/css"" />"
        End Function

        Public Shared Function StripHTML(ByVal Text As String, ByVal KeepLineBreaks As Boolean) As String
            ' The pattern drops everything from a < to the next >, so "<b>Hi</b>" gives "Hi"; a <
            ' with no later > stays.
            Return Regex.Replace(Text & "", "<[^>]*>", "")
        End Function

        Public Shared Sub AddDebugInfoData(ByVal DebugType As String, ByVal Details As String, ByVal DebugLevel As String)
            ' DateAdded comes from the database server's clock through GETDATE().
            Dim command As SqlCommand = Database.NewCommand("INSERT INTO [DebugInfo] ([DebugType], [Details], [DebugLevel], [DateAdded]) VALUES (@DebugType, @Details, @DebugLevel, GETDATE())")
            command.Parameters.AddWithValue("@DebugType", DebugType)
            command.Parameters.AddWithValue("@Details", Details)
            command.Parameters.AddWithValue("@DebugLevel", DebugLevel)
            Database.ExecuteScalar(command)
        End Sub

    End Class

End Namespace
