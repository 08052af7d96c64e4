Namespace Pelravia.Bank
    ''' <summary>
    ''' The signed-in user and the organisation element of the selected account, kept in the
    ''' user's session. Sign-in sets them.
    ''' </summary>
    Public NotInheritable Class SessionHelper

        Public Shared Property User As UserInfo
            Get
                Return CType(HttpContext.Current.Session("HelpDesk_User"), UserInfo)
            End Get
            Set(ByVal value As UserInfo)
                HttpContext.Current.Session("HelpDesk_User") = value
            End Set
        End Property

        Public Shared Property SelectedAccountOrgElementId As Integer
            Get
                Return CInt(HttpContext.Current.Session("HelpDesk_SelectedAccountOrgElementId"))
            End Get
            Set(ByVal value As Integer)
                HttpContext.Current.Session("HelpDesk_SelectedAccountOrgElementId") = value
            End Set
        End Property

    End Class

    Public Class UserInfo
        Public Property UserId As Integer
    End Class
End Namespace
