' Stands in for the product's sign-in and Password List screens, which this repository doesn't
' hold, and asks for no password. signin.aspx?user=<UserID>&list=<PasswordListID>&record=<PasswordID>
' (record left out or 0: the whole list) signs the user in, fills the session values that the
' request-access popup reads, from the database, and opens the popup.
Partial Public Class signin
    Inherits System.Web.UI.Page

    Protected Message As System.Web.UI.WebControls.Label

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Session.Clear()

        Dim User As DataTable = QueryByID("SELECT * FROM [UserAccounts] WHERE [UserID] = @ID", Request.QueryString("user"))
        If User.Rows.Count = 0 Then
            Message.Text = "There is no such user: nobody is signed in."
            Return
        End If
        For Each Name As String In {"UserID", "FirstName", "Surname", "UserCultureInfo"}
            Session(Name) = User.Rows(0)(Name).ToString
        Next

        Dim Settings As DataRow = QueryByID("SELECT * FROM [SystemSettings]", "").Rows(0)
        Session("SiteURL") = Settings("SiteURL").ToString
        Session("CultureInfo") = Settings("CultureInfo").ToString
        Session("IncludeApproversAllRequests") = Settings("IncludeApproversAllRequests").ToString
        Session("Access Request") = CBool(Settings("AccessRequestEmails"))

        Session("RA_PasswordListID") = Request.QueryString("list")
        Session("RA_PasswordID") = CStr(Val(Request.QueryString("record")))
        Session("RA_Title") = ""
        For Each List As DataRow In QueryByID("SELECT * FROM [PasswordLists] WHERE [PasswordListID] = @ID", Session("RA_PasswordListID")).Rows
            Session("PasswordList") = List("PasswordList").ToString
            Session("RA_Description") = List("Description").ToString
        Next
        If Session("RA_PasswordID") <> "0" Then
            For Each Record As DataRow In QueryByID("SELECT * FROM [Passwords] WHERE [PasswordID] = @ID", Session("RA_PasswordID")).Rows
                Session("RA_Title") = Record("Title").ToString
                Session("RA_Description") = Record("Description").ToString
            Next
        End If

        Response.Redirect("requestaccesspopup.aspx")

    End Sub

    Private Function QueryByID(ByVal SQL As String, ByVal ID As String) As DataTable
        Dim command As SqlCommand = Passwordstate.Database.NewCommand(SQL)
        command.Parameters.AddWithValue("@ID", ID & "")
        Return Passwordstate.Database.QueryTable(command)
    End Function

End Class
