''' <summary>Reads and writes the rows of the tests on the SQL Server stand-in.</summary>
Public Module Database

    ''' <summary>Runs SQL with its values as @p0, @p1 ...</summary>
    Public Function Query(ByVal SQL As String, ByVal ParamArray Values() As Object) As DataTable
        Using connection As New SqlConnection("Data Source=127.0.0.1,1433;User ID=test;Password=test;Encrypt=False")
            Dim command As New SqlCommand(SQL, connection)
            For Index As Integer = 0 To Values.Length - 1
                command.Parameters.AddWithValue("@p" & Index, Values(Index))
            Next
            Dim Table As New DataTable
            Dim Adapter As New SqlDataAdapter(command)
            Adapter.Fill(Table)
            Return Table
        End Using
    End Function

    ''' <summary>The first column of SQL's rows, as text.</summary>
    Public Function Column(ByVal SQL As String, ByVal ParamArray Values() As Object) As String()
        Return Query(SQL, Values).Rows.Cast(Of DataRow).Select(Function(Row) Row(0).ToString).ToArray()
    End Function

    Public Function NewRow(ByVal SQL As String, ByVal ParamArray Values() As Object) As Long
        Return CLng(Query(SQL & "; SELECT SCOPE_IDENTITY()", Values).Rows(0)(0))
    End Function

    Public Function NewUser(Optional ByVal Culture As String = "") As Long
        Return NewRow("INSERT INTO UserAccounts (FirstName, Surname, EmailAddress, UserCultureInfo) VALUES ('Test', 'User', 'test@example.com', @p0)", Culture)
    End Function

    ''' <summary>A list with the given list admins, none of whom is in a group.</summary>
    Public Function NewList(ByVal TimeBased As Boolean, ByVal NoApprovers As Integer, ByVal ParamArray Admins() As Long) As Long
        Dim List As Long = NewRow("INSERT INTO PasswordLists (PasswordList, TreePath, TimeBasedAccessRequired, NoApprovers) VALUES ('Test List', '\Test List', @p0, @p1)", TimeBased, NoApprovers)
        For Each Admin As Long In Admins
            Query("INSERT INTO PasswordListsACL (PasswordListID, UserID, Permissions) VALUES (@p0, @p1, 'A')", List, Admin)
        Next
        Return List
    End Function

    Public Sub Settings(ByVal IncludeApproversAllRequests As Boolean, ByVal AccessRequestEmails As Boolean)
        Query("UPDATE SystemSettings SET IncludeApproversAllRequests = @p0, AccessRequestEmails = @p1", IncludeApproversAllRequests, AccessRequestEmails)
    End Sub

End Module
