<%@ Page AutoEventWireup="false" CodeBehind="requestaccesspopup.aspx.vb" Inherits="passwords_shared_requestaccesspopup" %>
<%@ Register Assembly="Telerik.Web.UI" Namespace="Telerik.Web.UI" TagPrefix="telerik" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server">
    <title>Request Access</title>
    <asp:Literal ID="litHead" runat="server" />
    <telerik:RadCodeBlock ID="RadCodeBlock1" runat="server">
        <script type="text/javascript">
            function Cancel_Clicked() {
                window.close();
            }
        </script>
    </telerik:RadCodeBlock>
</head>
<body>
    <form id="form1" runat="server">
        <telerik:RadScriptManager ID="RadScriptManager1" runat="server" />
        <telerik:RadAjaxManager ID="RadAjaxManager1" runat="server" />
        <h1><asp:Image ID="Image2" runat="server" ImageUrl="~/images/bullet_key.png" />
            <asp:Label ID="TitleHeader" runat="server" /></h1>
        <telerik:RadCodeBlock ID="RadCodeBlock3" runat="server" />
        <telerik:RadAjaxPanel ID="MainPanel" runat="server">
            <table>
                <tr>
                    <td>Password List:</td>
                    <td><asp:Image ID="PasswordListImage" runat="server" />
                        <asp:Label ID="PasswordList" runat="server" />
                        <asp:Label ID="Description1" runat="server" /></td>
                </tr>
                <tr id="PasswordTitleTR" runat="server">
                    <td>Password Title:</td>
                    <td><asp:Label ID="Title" runat="server" />
                        <asp:Label ID="Description2" runat="server" /></td>
                </tr>
                <tr>
                    <td>Access Type:</td>
                    <td><asp:RadioButtonList ID="AccessType" runat="server" RepeatDirection="Horizontal">
                            <asp:ListItem Value="V">View</asp:ListItem>
                            <asp:ListItem Value="M">Modify</asp:ListItem>
                            <asp:ListItem Value="A">Admin</asp:ListItem>
                        </asp:RadioButtonList></td>
                </tr>
                <tr>
                    <td>Access Commences At:</td>
                    <td><telerik:RadDateTimePicker ID="AccessCommencesAt" runat="server" /></td>
                </tr>
                <tr>
                    <td>Access Expires At:</td>
                    <td><telerik:RadDateTimePicker ID="AccessExpiresAt" runat="server" />
                        <asp:Label ID="ExpiryDateLabel" runat="server" /></td>
                </tr>
                <tr>
                    <td>Reason:</td>
                    <td><asp:TextBox ID="Reason" runat="server" TextMode="MultiLine" Rows="4" Columns="50" /></td>
                </tr>
            </table>
            <div id="UserAlert" runat="server" visible="false">
                <asp:Image ID="AlertImage" runat="server" ImageUrl="~/images/bullet_key.png" />
                <asp:Label ID="AlertLabel" runat="server" />
            </div>
            <asp:RequiredFieldValidator ID="RequiredFieldValidator1" runat="server" ControlToValidate="Reason" ErrorMessage="Please enter a reason for your request." Display="None" />
            <asp:ValidationSummary ID="ValidationSummary1" runat="server" />
            <asp:LinkButton ID="SubmitButton" runat="server">Submit</asp:LinkButton>
            <asp:LinkButton ID="CancelButton" runat="server" CausesValidation="false" OnClientClick="Cancel_Clicked(); return false;">Cancel</asp:LinkButton>
        </telerik:RadAjaxPanel>
        <asp:LinkButton ID="SaveChangesButton" runat="server" Visible="false" />
    </form>
</body>
</html>
