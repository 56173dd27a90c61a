' Stand-in for the third-party Telerik UI controls, which no package registry serves: the five
' controls the request-access popup declares, with only the members it calls. Postbacks are
' plain full-page postbacks.

''' <summary>Shows each message given to Alert in the browser once the page has loaded.</summary>
Public Class RadAjaxManager
    Inherits Control

    Private AlertCount As Integer = 0

    Public Sub Alert(ByVal Message As String)
        AlertCount += 1
        Page.ClientScript.RegisterStartupScript(GetType(RadAjaxManager), "Alert" & AlertCount, "alert('" & HttpUtility.JavaScriptStringEncode(Message) & "');", True)
    End Sub

End Class

''' <summary>A text input for a date and time, written and read back in its Culture.</summary>
Public Class RadDateTimePicker
    Inherits Control
    Implements IPostBackDataHandler

    Public Property SelectedDate As DateTime?

    ''' <summary>Kept in view state, so a culture set on the first load holds on postback.</summary>
    Public Property Culture As CultureInfo
        Get
            Return New CultureInfo(If(CStr(ViewState("Culture")), CultureInfo.CurrentCulture.Name))
        End Get
        Set(ByVal value As CultureInfo)
            ViewState("Culture") = value.Name
        End Set
    End Property

    Public ReadOnly Property DbSelectedDate As Object
        Get
            If SelectedDate.HasValue Then Return SelectedDate.Value
            Return Nothing
        End Get
    End Property

    Public Function LoadPostData(ByVal postDataKey As String, ByVal postCollection As System.Collections.Specialized.NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
        Dim Value As DateTime
        If DateTime.TryParse(postCollection(postDataKey), Culture, DateTimeStyles.None, Value) Then
            SelectedDate = Value
        Else
            SelectedDate = Nothing
        End If
        Return False
    End Function

    Public Sub RaisePostDataChangedEvent() Implements IPostBackDataHandler.RaisePostDataChangedEvent
    End Sub

    Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
        writer.AddAttribute(HtmlTextWriterAttribute.Type, "text")
        writer.AddAttribute(HtmlTextWriterAttribute.Id, ClientID)
        writer.AddAttribute(HtmlTextWriterAttribute.Name, UniqueID)
        writer.AddAttribute("placeholder", Culture.DateTimeFormat.ShortDatePattern & " " & Culture.DateTimeFormat.ShortTimePattern)
        If SelectedDate.HasValue Then writer.AddAttribute(HtmlTextWriterAttribute.Value, SelectedDate.Value.ToString("g", Culture))
        writer.RenderBeginTag(HtmlTextWriterTag.Input)
        writer.RenderEndTag()
    End Sub

End Class

''' <summary>The framework's ScriptManager, so that registered startup scripts render.</summary>
Public Class RadScriptManager
    Inherits ScriptManager
End Class

''' <summary>A panel around its content.</summary>
Public Class RadAjaxPanel
    Inherits Panel
End Class

''' <summary>Renders its content as it stands.</summary>
Public Class RadCodeBlock
    Inherits Control
End Class
