' Lets a signed-in user ask for access to a whole password list or to one password record in it,
' using details placed in session before the popup opens (RA_PasswordListID, RA_PasswordID,
' RA_Title, RA_Description, PasswordList). On first load it fills the labels, copies list settings
' into session, checks what access the user already has so it can warn or disable Submit, and
' counts approvers without writing anything. On Submit it validates the form, creates the request,
' then runs the same approver query again with writing switched on to attach approvers, queue
' emails and add notifications. RA_PasswordID "0" marks a list request, and
' RA_TimeBasedAccessRequired, RA_NoApprovers and RA_ApproverCount carry values from the load to
' the click through session.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Configuration
Imports System.Reflection
Imports System.Web
Imports System.Web.UI
Imports Passwordstate

Partial Class passwords_shared_requestaccesspopup
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' All setup runs only on the first request. A postback skips it, so the session values written
    ''' by the queries below must still be there when Submit is clicked.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        If Page.IsPostBack = False Then

            Common.QuerySessionStatus(Page.Request.Url.AbsolutePath)

            litHead.Text = Environment.NewLine & Common.ReturnCSSStyling()

            ' Label text is rendered as markup, so each value taken from session is HTML-encoded
            ' before it is assigned.
            PasswordList.Text = HttpUtility.HtmlEncode(Session("PasswordList"))

            ' A record request shows the description in Description2 beside the record title. A
            ' list request hides the title row and shows the description in Description1 instead,
            ' so only one of the two labels is ever filled.
            If Session("RA_PasswordID") <> "0" Then

                Description1.Text = ""

                TitleHeader.Text = "Request Access to Password Record"

                If Session("RA_Description") <> "" Then
                    Description2.Text = HttpUtility.HtmlEncode("(" & Session("RA_Description") & ")")
                End If

                Title.Text = HttpUtility.HtmlEncode(Session("RA_Title"))

            Else

                PasswordTitleTR.Visible = False

                TitleHeader.Text = "Request Access to Password List"

                If Session("RA_Description") <> "" Then
                    Description1.Text = HttpUtility.HtmlEncode("(" & Session("RA_Description") & ")")
                End If

                Description2.Text = ""

                Title.Text = "Not applicable"

            End If

            ' Order matters: the list lookup stores RA_NoApprovers and RA_TimeBasedAccessRequired
            ' for the click handler, and the permission check may disable Submit before the
            ' approvers are counted.
            QueryPasswordListDetails()

            QueryIfUserHasPermissions()

            If Session("RA_PasswordID") <> "0" Then
                ' Admin access is offered only for whole lists, so a record request can choose
                ' only View or Modify.
                AccessType.Items.Remove(AccessType.Items.FindByValue("A"))
            End If

            ' With writing off, this only counts the approvers into RA_ApproverCount. It redirects
            ' to the no-approvers help page when none are found, and writes nothing, because no
            ' request ID exists yet.
            QueryApprovers(False, "")

            ' Both date pickers use the user's own culture when one is set, and otherwise the
            ' CultureInfo value held in session.
            If Session("UserCultureInfo").ToString <> "" Then

                Dim CultureInfo As System.Globalization.CultureInfo = New System.Globalization.CultureInfo(Session("UserCultureInfo").ToString)

                AccessCommencesAt.Culture = CultureInfo
                AccessExpiresAt.Culture = CultureInfo

            Else

                Dim CultureInfo As System.Globalization.CultureInfo = New System.Globalization.CultureInfo(Session("CultureInfo").ToString)

                AccessCommencesAt.Culture = CultureInfo
                AccessExpiresAt.Culture = CultureInfo

            End If

        End If

    End Sub


    ''' <summary>
    ''' Loads the list named by RA_PasswordListID. An empty result stores the page and method name
    ''' in FunctionCall and redirects without ending the response, so the loop simply runs zero
    ''' times and the rest of Page_Load still executes. With several rows, the last row's values
    ''' win.
    ''' </summary>
    Sub QueryPasswordListDetails()

        Dim dt As New DataTable
        Dim dr As DataRow
        Dim Parameters(0) As String

        Parameters(0) = Session("RA_PasswordListID")
        dt = Passwordstate.PasswordList.QueryPasswordLists(Parameters)

        If dt.Rows.Count = 0 Then
            HttpContext.Current.Session("FunctionCall") = "Page = " & Page.Request.Url.AbsolutePath & ", Method = " & System.Reflection.MethodBase.GetCurrentMethod().Name
            Response.Redirect("/error/recordnotfound.aspx", False)
        End If

        For Each dr In dt.Rows
            ' Stored as the text of the column values; PreChecksOkay later compares against
            ' "True", and the click handler passes RA_NoApprovers through CInt.
            Session("RA_TimeBasedAccessRequired") = dr("TimeBasedAccessRequired").ToString
            Session("RA_NoApprovers") = dr("NoApprovers").ToString

            If dr("TimeBasedAccessRequired").ToString = "True" Then
                ExpiryDateLabel.Text = "(Mandatory for this Password List)"
                ExpiryDateLabel.Font.Bold = True
            End If

            If dr("ImageFileName").ToString <> "" Then
                ' A list with no image file of its own falls back to the default key bullet image.
                PasswordListImage.ImageUrl = "~/images/lookupimages/" & dr("ImageFileName").ToString
            Else
                PasswordListImage.ImageUrl = "~/images/bullet_key.png"
            End If

            ' A request for a whole list whose PropagatePermissions is "True" is sent to a help
            ' page instead. The redirect does not end the response, so the remaining Page_Load
            ' steps still run.
            If Session("RA_PasswordID") = "0" Then
                ' Is a Password List request

                If dr("PropagatePermissions").ToString = "True" Then
                    Response.Redirect("/help/requestaccessprop.aspx", False)
                End If

            End If

        Next

        dt.Dispose()

    End Sub


    ''' <summary>
    ''' Works out what access the user already has and sets the alert text, and for a record request
    ''' it may disable Submit. The list permission is looked up first. The record ACL is queried
    ''' only for a record request where the user has no list permission, so PasswordPermissions ends
    ''' as "NA", "NA - List Access", "None" or the record's own permission code.
    ''' </summary>
    Private Sub QueryIfUserHasPermissions()

        Dim dt As New DataTable
        Dim dr As DataRow
        Dim AlertText As String
        Dim YouAlreadyHaveAccess As Boolean = False
        Dim YouAlreadyHaveAccessList As Boolean = False
        Dim PasswordListPermissions As String = ""
        Dim PasswordPermissions As String = "NA"
        Dim PermissionsText As String = ""

        dt = Passwordstate.PasswordList.CheckPasswordListFolderPermission(Session("RA_PasswordListID"))

        If dt.Rows.Count = 0 Then
            YouAlreadyHaveAccessList = False
        Else
            YouAlreadyHaveAccessList = True

            For Each dr In dt.Rows
                ' With several permission rows, the last row's code is the one kept.
                PasswordListPermissions = dr("Permissions").ToString
            Next
        End If

        dt.Clear()
        dt.Dispose()
        dt = Nothing


        If Session("RA_PasswordID") <> "0" Then
            If YouAlreadyHaveAccessList = True Then
                PasswordPermissions = "NA - List Access"
            Else
                Dim dt2 As New DataTable
                Dim dr2 As DataRow
                Dim Parameters(0) As String

                Parameters(0) = Session("RA_PasswordID")
                dt2 = Password.QueryPasswordsACLForUser(Parameters)

                If dt2.Rows.Count = 0 Then
                    YouAlreadyHaveAccess = False
                    PasswordPermissions = "None"
                Else
                    YouAlreadyHaveAccess = True

                    For Each dr2 In dt2.Rows
                        PasswordPermissions = dr2("Permissions").ToString
                    Next
                End If

                dt2.Clear()
                dt2.Dispose()
                dt2 = Nothing
            End If
        End If


        AlertText = ""

        ' Only the codes V, M and A count as existing list access; any other value produces no
        ' list alert.
        If PasswordListPermissions = "V" Or PasswordListPermissions = "M" Or PasswordListPermissions = "A" Then

            Select Case PasswordListPermissions
                Case "V"
                    PermissionsText = "View"
                Case "M"
                    PermissionsText = "Modify"
                Case "A"
                    PermissionsText = "Admin"
            End Select

            AlertText = "Please note you already have '" & PermissionsText & "' access to this Password List."

        End If


        ' For a record request where the user already holds list access, Submit is disabled and
        ' its client script is removed, since list access already covers the record. For example,
        ' list permission "M" disables Submit and shows "...already have 'Modify' access to the
        ' Password List this record is in." A list request with list access keeps Submit enabled
        ' and keeps the list alert set above.
        If Session("RA_PasswordID") <> "0" And (PasswordListPermissions = "V" Or PasswordListPermissions = "M" Or PasswordListPermissions = "A") Then

            SubmitButton.Enabled = False
            SubmitButton.OnClientClick = Nothing
            SubmitButton.CssClass = "stLink2_Disabled"

            AlertText = "Please note you already have '" & PermissionsText & "' access to the Password List this record is in."

        Else
            ' Reached for list requests too, but PasswordPermissions is still "NA" there, so no
            ' record alert is added and any list alert remains.
            Select Case PasswordPermissions
                Case "V"
                    PermissionsText = "View"
                Case "M"
                    PermissionsText = "Modify"
            End Select

            If PasswordPermissions = "V" Or PasswordPermissions = "M" Then
                AlertText = "Please note you already have '" & PermissionsText & "' access to this Password Record."
            End If
        End If


        If AlertText <> "" Then
            AlertLabel.Text = AlertText
            UserAlert.Visible = True
        End If

    End Sub


    ''' <summary>
    ''' Takes the list, record, title and description from session, and only the reason, access type
    ''' and dates from the form.
    ''' </summary>
    Protected Sub SubmitButton_Click(sender As Object, e As EventArgs) Handles SubmitButton.Click

        Dim AccessRequestID As String = ""
        Dim PasswordListID As String = Session("RA_PasswordListID")
        Dim PasswordList As String = Session("PasswordList")
        Dim Description As String = Session("RA_Description")
        Dim PasswordID As String = Session("RA_PasswordID")
        Dim PasswordTitle As String = Session("RA_Title")
        Dim NoApprovers As String = ""

        ' Missing user or list details make the page run the client function Cancel_Clicked at
        ' startup instead of creating a request.
        If Session("UserID") = "" Or PasswordListID = "" Or PasswordList = "" Then
            Dim CloseWindow As String = "Cancel_Clicked();"
            ScriptManager.RegisterStartupScript(Me, Me.GetType(), "CloseWindow", CloseWindow, True)
        Else
            If PreChecksOkay() = True Then

                ' The approver count sent is the smaller of the approvers found at load time and
                ' the list's NoApprovers setting. For example, a list requiring 3 approvers with
                ' only 2 found sends 2, while 5 found sends 3.
                If CInt(Session("RA_ApproverCount")) < CInt(Session("RA_NoApprovers")) Then
                    NoApprovers = Session("RA_ApproverCount")
                Else
                    NoApprovers = Session("RA_NoApprovers")
                End If

                ' An ID of "0" or an empty value is sent as a list request, with record ID 0 and
                ' an empty title.
                If PasswordID = "0" Or PasswordID = "" Then
                    AccessRequestID = Passwordstate.PasswordList.RequestPasswordListAccess(PasswordListID, PasswordList, Description, 0, "", Reason.Text, AccessType.SelectedValue, NoApprovers, AccessCommencesAt.DbSelectedDate, AccessExpiresAt.DbSelectedDate)
                Else
                    AccessRequestID = Passwordstate.PasswordList.RequestPasswordListAccess(PasswordListID, PasswordList, Description, PasswordID, PasswordTitle, Reason.Text, AccessType.SelectedValue, NoApprovers, AccessCommencesAt.DbSelectedDate, AccessExpiresAt.DbSelectedDate)
                End If

                ' Approvers can be attached only once the request exists, so this second pass uses
                ' the new AccessRequestID with writing switched on.
                QueryApprovers(True, AccessRequestID)

                Response.Redirect("accessrequestsent.aspx")
            End If
        End If

    End Sub


    ''' <summary>
    ''' Both checks always run, so a user who breaks both rules sees both alerts. An expiration date
    ''' is required only when the list's TimeBasedAccessRequired is "True", and a start date is
    ''' never required.
    ''' </summary>
    Function PreChecksOkay() As Boolean

        Dim ReturnValue As Boolean = True

        If Session("RA_TimeBasedAccessRequired") = "True" And AccessExpiresAt.DbSelectedDate Is Nothing Then
            ReturnValue = False
            RadAjaxManager1.Alert("You must specify an Expiration Date before proceeding.")
        End If

        If AccessType.SelectedValue = "" Then
            ReturnValue = False
            RadAjaxManager1.Alert("You must select what type of access you require before proceeding.")
        End If

        Return ReturnValue

    End Function


    ''' <summary>
    ''' Gathers approvers from up to three sources: list admins, "Additional Approvers" added to
    ''' every request when IncludeApproversAllRequests is "True", and "Additional Approvers" as a
    ''' fallback when no list admin exists. With AddToRequestForApproval False it only counts them.
    ''' With it True, each approver is attached to the request, emailed when session "Access
    ''' Request" is True, and given a "Pending Access Request" notification unless one already
    ''' exists.
    ''' </summary>
    Sub QueryApprovers(ByVal AddToRequestForApproval As Boolean, ByVal AccessRequestID As String)

        Dim PasswordListID As String = Session("RA_PasswordListID")
        Dim ErrorLocation As String = ""
        Dim SQL As String = ""
        Dim ApproverCount As Integer = 0
        Dim ApproverIDs As New System.Collections.Generic.List(Of String)

        Try
            Using connection As New SqlClient.SqlConnection(ConfigurationManager.ConnectionStrings("PasswordstateConnectionString").ConnectionString)
                connection.Open()

                ' The first SELECT finds users who get Admin on the list through a security group,
                ' and the second finds users given Admin on the list directly. UNION drops rows
                ' that are exactly the same, so a user who qualifies both ways is returned once.
                SQL = "SELECT UserAccounts.UserID, UserAccounts.FirstName, UserAccounts.Surname, UserAccounts.EmailAddress "
                SQL += "FROM [PasswordListsACL] "
                SQL += "INNER JOIN [SecurityGroupsMembership] ON SecurityGroupsMembership.SecurityGroupID = PasswordListsACL.SecurityGroupID "
                SQL += "INNER JOIN [UserAccounts] ON UserAccounts.UserID = SecurityGroupsMembership.UserID "
                SQL += "WHERE (PasswordListsACL.Permissions = 'A') AND (PasswordListsACL.PasswordListID = @PasswordListID) "
                SQL += "UNION "
                SQL += "SELECT UserAccounts.UserID, UserAccounts.FirstName, UserAccounts.Surname, UserAccounts.EmailAddress "
                SQL += "FROM [PasswordListsACL] "
                SQL += "INNER JOIN UserAccounts ON UserAccounts.UserID = PasswordListsACL.UserID "
                SQL += "WHERE (PasswordListsACL.Permissions = 'A') AND (PasswordListsACL.PasswordListID = @PasswordListID)"

                ' This UNION wil only pick UP invidual users where 'A"ll has ben applied to that flagged user

                Dim command As SqlClient.SqlCommand = New SqlClient.SqlCommand(SQL, connection)
                command.Parameters.AddWithValue("@PasswordListID", PasswordListID)

                Dim reader As SqlClient.SqlDataReader = command.ExecuteReader()

                If reader.HasRows Then
                    While reader.Read()
                        ApproverCount = ApproverCount + 1
                        ' IDs are kept so the "Additional Approvers" pass below can skip users
                        ' already counted here.
                        ApproverIDs.Add(reader("UserID").ToString)

                        If AddToRequestForApproval Then
                            Passwordstate.PasswordList.AddAccessRequestApprovers(AccessRequestID, reader("UserID").ToString)

                            If HttpContext.Current.Session("Access Request") = True Then
                                SendApproverEmail(Session("RA_PasswordListID"), Session("RA_PasswordID"), Session("PasswordList"), AccessType.SelectedValue, Session("RA_Description"), reader("UserID").ToString, reader("EmailAddress").ToString, reader("FirstName").ToString)
                            End If

                            ' Each user gets at most one "Pending Access Request" notification at
                            ' a time, whatever the number of requests.
                            If Notification.QueryIfUserHasExistingNotification("Pending Access Request", reader("UserID").ToString) = False Then
                                Notification.AddNotification("Pending Access Request", reader("UserID"), AccessRequestID)
                            End If
                        End If
                    End While
                End If

            End Using

            ' Add users with the "Include Approvers on 'All' Requests" feature access
            If Session("IncludeApproversAllRequests") = "True" Then

                ' Additional Approvers are added to every request here, except those already
                ' found above as list admins, so each approver is added and counted once.
                Dim dt3 As New DataTable
                Dim dr3 As DataRow

                ' Each returned row must supply the UserID, EmailAddress and FirstName columns,
                ' which the loop reads.
                dt3 = FeaturePermission.QueryAllUsersByFeatureAccess("Additional Approvers")

                If dt3.Rows.Count <> 0 Then
                    For Each dr3 In dt3.Rows
                        If ApproverIDs.Contains(dr3("UserID").ToString) Then Continue For
                        ApproverCount = ApproverCount + 1

                        If AddToRequestForApproval Then
                            Passwordstate.PasswordList.AddAccessRequestApprovers(AccessRequestID, dr3("UserID").ToString)

                            If HttpContext.Current.Session("Access Request") = True Then
                                SendApproverEmail(Session("RA_PasswordListID"), Session("RA_PasswordID"), Session("PasswordList"), AccessType.SelectedValue, Session("RA_Description"), dr3("UserID").ToString, dr3("EmailAddress").ToString, dr3("FirstName").ToString)
                            End If

                            If Notification.QueryIfUserHasExistingNotification("Pending Access Request", dr3("UserID").ToString) = False Then
                                Notification.AddNotification("Pending Access Request", dr3("UserID"), AccessRequestID)
                            End If
                        End If
                    Next
                End If

                dt3.Clear()
                dt3.Dispose()
                dt3 = Nothing
            End If


            ' If no Approvers, we need to ensure Additional Approvers are added as a last resort
            If ApproverCount = 0 And Session("IncludeApproversAllRequests") = "False" Then
                Dim dt4 As New DataTable
                Dim dr4 As DataRow

                ' Reached only when no list admin was found and the setting is exactly "False", so
                ' ApproverIDs is empty and no duplicate check is needed. A setting with any other
                ' value runs neither "Additional Approvers" pass. For example, two group admins
                ' and one direct admin who is one of them give 2, and with the setting "True" plus
                ' Additional Approvers that include one new user the count becomes 3.
                dt4 = FeaturePermission.QueryAllUsersByFeatureAccess("Additional Approvers")

                If dt4.Rows.Count <> 0 Then
                    For Each dr4 In dt4.Rows
                        ApproverCount = ApproverCount + 1

                        If AddToRequestForApproval Then
                            Passwordstate.PasswordList.AddAccessRequestApprovers(AccessRequestID, dr4("UserID").ToString)

                            If HttpContext.Current.Session("Access Request") = True Then
                                SendApproverEmail(Session("RA_PasswordListID"), Session("RA_PasswordID"), Session("PasswordList"), AccessType.SelectedValue, Session("RA_Description"), dr4("UserID").ToString, dr4("EmailAddress").ToString, dr4("FirstName").ToString)
                            End If

                            If Notification.QueryIfUserHasExistingNotification("Pending Access Request", dr4("UserID").ToString) = False Then
                                Notification.AddNotification("Pending Access Request", dr4("UserID"), AccessRequestID)
                            End If
                        End If
                    Next
                End If

                dt4.Clear()
                dt4.Dispose()
                dt4 = Nothing
            End If

            If ApproverCount = 0 Then
                ' The redirect does not end the response, so the count of 0 is still stored in
                ' session below.
                Response.Redirect("/help/noapprovers.aspx", False)
            End If

            Session("RA_ApproverCount") = ApproverCount

        Catch ex As Exception
            ' Only these two messages redirect to the error page. Any other error is logged,
            ' RA_ApproverCount keeps its earlier session value, and the page continues, except
            ' on Submit, which goes to the error page rather than report the request as sent.
            If ex.Message = "RedirectException" Or ex.Message = "Padding is invalid and cannot be removed." Then
                ' ErrorLocation is never assigned inside the Try block, so this always builds the
                ' data-integrity page URL with the URL-encoded method name, and the redirect ends
                ' the response.
                If ErrorLocation = "" Then ErrorLocation = "/error/dataintegrityerror.aspx?method=" & HttpContext.Current.Server.UrlEncode(System.Reflection.MethodBase.GetCurrentMethod().Name)
                HttpContext.Current.Response.Redirect(ErrorLocation, True)
            Else
                HttpContext.Current.Session("ErrorCode") = ex.Message
                HttpContext.Current.Session("stacktrace") = ex.StackTrace
                Common.AddDebugInfoData("General Error", "Error Code = " + ex.Message + ", " + "StackTrace = " + ex.StackTrace, "Error")
                If AddToRequestForApproval Then HttpContext.Current.Response.Redirect("/error/dataintegrityerror.aspx?method=" & HttpContext.Current.Server.UrlEncode(System.Reflection.MethodBase.GetCurrentMethod().Name), True)
            End If
        End Try

    End Sub


    ''' <summary>
    ''' Builds an HTML email body for one approver and queues it under the "Access Request"
    ''' template. Every user-supplied or session-supplied value is passed through Common.StripHTML
    ''' before it is placed in the markup.
    ''' </summary>
    Sub SendApproverEmail(ByVal PasswordListID As String, ByVal PasswordID As String, ByVal PasswordList As String, ByVal Permissions As String, ByVal Description As String, ByVal UserID As String, ByVal EmailAddress As String, ByVal FirstName As String)

        Dim QueueID As String = ""
        Dim PermissionsText As String = ""
        Dim Body As String = ""
        Dim TreePath As String = Passwordstate.PasswordList.ReturnTreePath(PasswordListID)

        ' Any code other than V, M or A leaves PermissionsText empty, so the Access Type line
        ' shows blank.
        Select Case Permissions
            Case "V"
                PermissionsText = "View Access"
            Case "M"
                PermissionsText = "Modify Access"
            Case "A"
                PermissionsText = "Admin Access"
        End Select

        ' PasswordID is a string compared with the number 0, so VB converts it, and "0" selects
        ' the list-request wording.
        If PasswordID = 0 Then
            Body &= Common.StripHTML((HttpContext.Current.Session("FirstName") & " " & HttpContext.Current.Session("Surname")), False) & " has requested access to the following <strong>Password List</strong>:<br /><br />"
        Else
            Body &= Common.StripHTML((HttpContext.Current.Session("FirstName") & " " & HttpContext.Current.Session("Surname")), False) & " has requested access to the following <strong>Individual Password</strong>:<br /><br />"
        End If

        If PasswordID = 0 Then
            If Description.ToString = "" Then
                Body &= "<strong>Password List:</strong> <a href='" & Common.StripHTML(HttpContext.Current.Session("SiteURL"), False) & "/plid=" & PasswordListID & "' title=" & Chr(34) & Chr(34) & ">" & Common.StripHTML(PasswordList, False) & "</a><br />"
                Body &= "<strong>Tree Path:</strong> " & Common.StripHTML(TreePath, False) & "<br />"
            Else
                Body &= "<strong>Password List:</strong> <a href='" & Common.StripHTML(HttpContext.Current.Session("SiteURL"), False) & "/plid=" & PasswordListID & "' title=" & Chr(34) & Chr(34) & ">" & Common.StripHTML(PasswordList, False) & "</a> (" & Common.StripHTML(Description.ToString, False) & ")<br />"
                Body &= "<strong>Tree Path:</strong> " & Common.StripHTML(TreePath, False) & "<br />"
            End If
            Body &= "<strong>Password Title:</strong> Not Applicable - Request is for access to entire Password List<br />"
        Else
            Body &= "<strong>Password List:</strong> <a href='" & Common.StripHTML(HttpContext.Current.Session("SiteURL"), False) & "/plid=" & PasswordListID & "' title=" & Chr(34) & Chr(34) & ">" & Common.StripHTML(PasswordList, False) & "</a><br />"
            If Description.ToString = "" Then
                ' The record title is read from the Title label filled at load, not from session.
                Body &= "<strong>Password Title:</strong> <a href='" & Common.StripHTML(HttpContext.Current.Session("SiteURL"), False) & "/pid=" & PasswordID & "' title=" & Chr(34) & Chr(34) & ">" & Common.StripHTML(Title.Text, False) & "</a><br />"
            Else
                Body &= "<strong>Password Title:</strong> <a href='" & Common.StripHTML(HttpContext.Current.Session("SiteURL"), False) & "/pid=" & PasswordID & "' title=" & Chr(34) & Chr(34) & ">" & Common.StripHTML(Title.Text, False) & "</a> (" & Common.StripHTML(Description.ToString, False) & ")<br />"
            End If

        End If


        Body &= "<strong>Access Type:</strong> " & Common.StripHTML(PermissionsText, False) & "<br />"

        If AccessCommencesAt.DbSelectedDate Is Nothing Then
            Body &= "<strong>Start Date:</strong> Not Specified<br />"
        Else
            ' The format gives the full weekday name, a two-digit day, the full month name, a
            ' four-digit year and 12-hour time with an AM/PM designator, using the current thread
            ' culture rather than the picker's culture.
            Body &= "<strong>Start Date:</strong> " & Common.StripHTML(AccessCommencesAt.SelectedDate.Value.ToString("dddd, dd MMMM yyyy hh:mm tt"), False) & "<br />"
        End If

        If AccessExpiresAt.DbSelectedDate Is Nothing Then
            Body &= "<strong>Expiration Date:</strong> Not Specified<br />"
        Else
            Body &= "<strong>Expiration Date:</strong> " & Common.StripHTML(AccessExpiresAt.SelectedDate.Value.ToString("dddd, dd MMMM yyyy hh:mm tt"), False) & "<br />"
        End If

        Body &= "<strong>Reason:</strong> " & Common.StripHTML(Reason.Text, False) & "<br /><br />"

        Body &= "To process this request, please click on the following link - <a href='" & Common.StripHTML(HttpContext.Current.Session("SiteURL"), False) & "/default.aspx?ViewAccessRequests=True' title=" & Chr(34) & Chr(34) & ">View Pending Access Requests</a>.<br /><br />"

        ' Warns that another approver may already have processed the request, in which case it
        ' will not appear on the Pending Access Requests screen.
        Body &= "Please be aware that if another 'Approver' has already processed this request, it will not show on the 'Pending Access Requests' screen."

        ' Queued rather than sent immediately. The list and record IDs are passed along with the
        ' body, and the record ID is "0" for a list request.
        Email.QueueEmail("Access Request", UserID, EmailAddress, FirstName, "", "", "", "", "", Body, PasswordListID, PasswordID)

    End Sub

End Class
