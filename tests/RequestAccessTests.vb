''' <summary>
''' The request-access jobs, through the start page and the popup over HTTP, with what Submit
''' wrote read back from the SQL Server stand-in. Sample data: users 2 (Bob, list 1's admin
''' through group 1), 3 (Carol), 4 (Dave, "Additional Approvers") and 5 (Erin, View on list 1
''' and Modify on record 2); list 1 (time-based, record 1), list 2 (propagates), list 3 (record 2).
''' </summary>
Public Class RequestAccessTests

    ''' <summary>
    ''' Signing in as Carol with only a list in the query string opens the list form. The checks
    ''' expect the list heading, the list's name and description, an option with value A, and the
    ''' mandatory note.
    ''' </summary>
    <Fact>
    Public Sub ListPopupShowsTheList()
        Dim Page As String = New Browser().SignIn("user=3&list=1").Page

        Assert.Contains(">Request Access to Password List<", Page)
        Assert.Contains(">Servers &amp; Routers<", Page)
        Assert.Contains("<span id=""Description1"">(Core network)</span>", Page)
        ' The Title span is only checked for on the record form below, so its absence here shows
        ' the page did not render a record.
        Assert.DoesNotContain("id=""Title""", Page)
        Assert.Contains("value=""A""", Page)
        Assert.Contains("(Mandatory for this Password List)", Page)
    End Sub

    <Fact>
    Public Sub RecordPopupShowsTheRecord()
        Dim Page As String = New Browser().SignIn("user=3&list=1&record=1").Page

        Assert.Contains(">Request Access to Password Record<", Page)
        Assert.Contains("<span id=""Title"">Core switch</span>", Page)
        Assert.Contains("<span id=""Description2"">(Rack 4)</span>", Page)
        ' The record form for the same list offers no option with value A, unlike the list form
        ' above.
        Assert.DoesNotContain("value=""A""", Page)
    End Sub

    <Fact>
    Public Sub SubmitRecordsTheRequestItsApproversNotificationsAndEmails()
        ' This turns off adding Additional Approvers to every request and turns on access request
        ' emails, so only the list's admins should approve.
        Settings(False, True)
        Dim Admin As Long = NewUser(), GroupAdmin As Long = NewUser(), Requester As Long = NewUser("en-AU")
        ' The list asks for 3 approvers, but only two distinct users can approve it. Admin holds A
        ' directly, and both Admin and GroupAdmin hold it through a group whose ID is the negated
        ' new Admin ID, so each run gets its own group.
        Dim List As Long = NewList(False, 3, Admin)
        Query("INSERT INTO PasswordListsACL (PasswordListID, SecurityGroupID, Permissions) VALUES (@p0, @p1, 'A')", List, -Admin)
        Query("INSERT INTO SecurityGroupsMembership (SecurityGroupID, UserID) VALUES (@p0, @p1), (@p0, @p2)", -Admin, Admin, GroupAdmin)
        ' The reason is a fresh GUID so this run's request row can be found among rows left by
        ' other runs.
        Dim Reason As String = Guid.NewGuid().ToString()

        Dim Browser As Browser = New Browser().SignIn("user=" & Requester & "&list=" & List)
        Browser.Submit("AccessType=M", "AccessExpiresAt=31/12/2027 17:00", "Reason=" & Reason)

        Assert.Equal("/accessrequestsent.aspx", Browser.Location)
        Dim Request As DataTable = Query("SELECT * FROM AccessRequests WHERE Reason = @p0", Reason)
        Assert.Equal(1, Request.Rows.Count)
        Assert.Equal(Requester.ToString, Request.Rows(0)("UserID").ToString)
        Assert.Equal("M", Request.Rows(0)("Permissions"))
        ' Worked case: 3 were asked for, and Admin appears twice, directly and through the group.
        ' Counted once, that leaves Admin and GroupAdmin, so the request stores 2.
        Assert.Equal(2L, Request.Rows(0)("NoApprovers"))
        ' The list was made with TimeBased False, so no start date is stored. The requester's
        ' culture is en-AU, and the stored expiry must be 31 December 2027 at 17:00.
        Assert.Equal(DBNull.Value, Request.Rows(0)("StartDate"))
        Assert.Equal(New DateTime(2027, 12, 31, 17, 0, 0), Request.Rows(0)("ExpiryDate"))
        Dim Approvers As String() = {Admin.ToString, GroupAdmin.ToString}
        Dim ID As Object = Request.Rows(0)("AccessRequestID")
        ' The same two users, in UserID order, must be the approvers, the pending-request
        ' notification recipients and the queued email recipients.
        Assert.Equal(Approvers, Column("SELECT UserID FROM AccessRequestApprovers WHERE AccessRequestID = @p0 ORDER BY UserID", ID))
        Assert.Equal(Approvers, Column("SELECT UserID FROM Notifications WHERE ItemID = @p0 AND NotificationType = 'Pending Access Request' ORDER BY UserID", ID))
        Assert.Equal(Approvers, Column("SELECT UserID FROM EmailQueue WHERE PasswordListID = @p0 AND EmailType = 'Access Request' ORDER BY UserID", List))
    End Sub

    <Fact>
    Public Sub AccessTheUserHoldsIsShown()
        Dim ListRequest As String = New Browser().SignIn("user=5&list=1").Page
        Assert.Contains("already have 'View' access to this Password List.", ListRequest)
        ' Erin already holds View, but the Submit link still posts back, so the request can still
        ' be made.
        Assert.Contains("__doPostBack(&#39;SubmitButton&#39;", ListRequest)

        Dim RecordInAdminsList As String = New Browser().SignIn("user=2&list=1&record=1").Page
        Assert.Contains("already have 'Admin' access to the Password List this record is in.", RecordInAdminsList)
        ' For Bob, list admin through group 1, the record form's Submit link carries the disabled
        ' class instead.
        Assert.Matches("<a id=""SubmitButton"" class=""[^""]*stLink2_Disabled"">Submit</a>", RecordInAdminsList)

        Dim RecordHeld As String = New Browser().SignIn("user=5&list=3&record=2").Page
        Assert.Contains("already have 'Modify' access to this Password Record.", RecordHeld)
    End Sub

    <Fact>
    Public Sub PreChecksStopTheRequestWithBothAlertsInOneClick()
        Dim List As Long = NewList(True, 1, NewUser())
        Dim Reason As String = Guid.NewGuid().ToString()

        Dim Browser As Browser = New Browser().SignIn("user=3&list=" & List)
        ' The list is time-based and no access type or expiry is posted, so both checks fail on
        ' the same response.
        Browser.Submit("Reason=" & Reason)

        Assert.Contains("alert('You must specify an Expiration Date before proceeding.');", Browser.Page)
        Assert.Contains("alert('You must select what type of access you require before proceeding.');", Browser.Page)
        Assert.Empty(Query("SELECT * FROM AccessRequests WHERE Reason = @p0", Reason).Rows)
    End Sub

    <Fact>
    Public Sub AdditionalApproversJoinEveryRequestOrStandInForMissingAdmins()
        Dim Admin As Long = NewUser()
        Settings(True, True)
        ' With the setting on, user 4 joins the admin's approval. User 4 sorts first because
        ' UserID is ordered numerically and the new Admin's ID is larger.
        Assert.Equal({"4", Admin.ToString}, SubmitAndReadApprovers(NewList(False, 1, Admin)))
        ' When user 4 is already the list admin, it is listed once, not twice.
        Assert.Equal({"4"}, SubmitAndReadApprovers(NewList(False, 1, 4)))

        Settings(False, True)
        ' With the setting off, a list with no admins still gets user 4 as its only approver.
        Assert.Equal({"4"}, SubmitAndReadApprovers(NewList(False, 1)))

        ' With no Additional Approvers left and no list admins, signing in to the request is
        ' redirected to the no-approvers help page.
        Query("DELETE FROM FeaturePermissions")
        Try
            Dim Browser As Browser = New Browser().SignIn("user=3&list=" & NewList(False, 1))
            Assert.Equal("/help/noapprovers.aspx", Browser.Location)
        Finally
            ' Other tests rely on user 4 being an Additional Approver, so the row is put back even
            ' if the assertion fails.
            Query("INSERT INTO FeaturePermissions (Feature, UserID) VALUES ('Additional Approvers', 4)")
        End Try
    End Sub

    <Fact>
    Public Sub NotifiedApproversGetNoSecondNotificationAndEmailsOffQueueNone()
        ' Emails are off, and Notified already holds a pending-access notification before the
        ' request.
        Settings(False, False)
        Dim Notified As Long = NewUser(), Fresh As Long = NewUser()
        Query("INSERT INTO Notifications (NotificationType, UserID, ItemID, DateAdded) VALUES ('Pending Access Request', @p0, 0, GETDATE())", Notified)
        Dim List As Long = NewList(False, 1, Notified, Fresh)

        Assert.Equal({Notified.ToString, Fresh.ToString}, SubmitAndReadApprovers(List))

        ' Exactly one notification row per user means Notified kept its earlier one and got no
        ' second, while Fresh got a new one.
        Assert.Equal({Notified.ToString, Fresh.ToString}, Column("SELECT UserID FROM Notifications WHERE UserID IN (@p0, @p1) ORDER BY UserID", Notified, Fresh))
        Assert.Empty(Query("SELECT * FROM EmailQueue WHERE PasswordListID = @p0", List).Rows)
    End Sub

    <Fact>
    Public Sub BrowserIsSentWhereTheRequestCannotGo()
        Assert.Equal("/help/requestaccessprop.aspx", New Browser().SignIn("user=3&list=2").Location)
        Assert.Equal("/error/recordnotfound.aspx", New Browser().SignIn("user=3&list=999999").Location)
        Dim NoUser As New Browser()
        NoUser.Open("/requestaccesspopup.aspx")
        Assert.Equal("/signin.aspx", NoUser.Location)

        Dim Reason As String = Guid.NewGuid().ToString()
        Dim Browser As Browser = New Browser().SignIn("user=3&list=3")
        Dim Form As String = Browser.Page
        ' The form is saved while signed in as Carol, then the session is signed in as user 0 and
        ' the form is put back. The post is therefore made under a session that is no longer
        ' Carol's.
        Browser.Open("/signin.aspx?user=0")
        Browser.Page = Form
        Browser.Submit("AccessType=V", "Reason=" & Reason)
        ' The response runs Cancel_Clicked and writes no request row.
        Assert.Contains("//<![CDATA[" & vbLf & "Cancel_Clicked();", Browser.Page)
        Assert.Empty(Query("SELECT * FROM AccessRequests WHERE Reason = @p0", Reason).Rows)
    End Sub

    ''' <summary>Submits a View request on the list as Carol and returns its approvers.</summary>
    Private Function SubmitAndReadApprovers(ByVal List As Long) As String()
        Dim Reason As String = Guid.NewGuid().ToString()
        Dim Browser As Browser = New Browser().SignIn("user=3&list=" & List)
        Browser.Submit("AccessType=V", "Reason=" & Reason)
        ' The join finds this call's request through its unique reason, ordered by numeric UserID
        ' so callers can compare fixed arrays.
        Return Column("SELECT AccessRequestApprovers.UserID FROM AccessRequestApprovers INNER JOIN AccessRequests ON AccessRequests.AccessRequestID = AccessRequestApprovers.AccessRequestID WHERE Reason = @p0 ORDER BY AccessRequestApprovers.UserID", Reason)
    End Function

End Class
