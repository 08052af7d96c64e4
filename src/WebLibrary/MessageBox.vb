Namespace Pelravia.WebLibrary
    ''' <summary>
    ''' Shows messages to the user as browser alerts on the page being served.
    ''' </summary>
    Public NotInheritable Class MessageBox

        Public Enum eMessageType
            Information
        End Enum

        Public Shared Sub Show(ByVal message As String)
            Show(message, eMessageType.Information)
        End Sub

        ''' <summary>
        ''' The message is encoded as a script string, so quotes and line breaks reach the alert as
        ''' they are. The script is its own key: the same message shows once per response.
        ''' </summary>
        Public Shared Sub Show(ByVal message As String, ByVal messageType As eMessageType)
            Dim page As Page = CType(HttpContext.Current.Handler, Page)
            Dim script As String = "alert('" & HttpUtility.JavaScriptStringEncode(message) & "');"
            page.ClientScript.RegisterStartupScript(GetType(MessageBox), script, script, True)
        End Sub

        ''' <summary>
        ''' The button posts back only when the user confirms.
        ''' </summary>
        Public Shared Sub AddDeleteConfirmation(ByVal button As Button)
            button.OnClientClick = "return confirm('Are you sure you want to delete this record?');"
        End Sub

    End Class
End Namespace
