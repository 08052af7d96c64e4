' Stand-in for the portal's sign-in, which is not part of this project. Registered in web.config,
' it signs every new session in as one demo customer before the page runs.
Public Class DemoSignIn
    Implements IHttpModule

    Public Sub Init(ByVal application As HttpApplication) Implements IHttpModule.Init
        AddHandler application.PostAcquireRequestState, AddressOf SignIn
    End Sub

    Private Sub SignIn(ByVal sender As Object, ByVal e As EventArgs)
        Dim session As SessionState.HttpSessionState = HttpContext.Current.Session
        If session Is Nothing OrElse session("HelpDesk_AccountId") IsNot Nothing Then Return
        Dim accounts As New DataSet()
        Dim customer As DataTable = accounts.Tables.Add("Customer")
        customer.Columns.Add("HostAccountId", GetType(Integer))
        customer.Rows.Add(1002)
        Dim account As DataTable = accounts.Tables.Add("Account")
        account.Columns.Add("accountid", GetType(Integer))
        account.Columns.Add("AccountNumberWithHead", GetType(String))
        account.Rows.Add(1001, "SAV-0001001 Savings")
        account.Rows.Add(1002, "CUR-0001002 Current")
        session("HelpDesk_AccountList") = accounts
        session("HelpDesk_AccountId") = 1002
        Pelravia.Bank.SessionHelper.User = New Pelravia.Bank.UserInfo With {.UserId = 7}
        Pelravia.Bank.SessionHelper.SelectedAccountOrgElementId = 3
    End Sub

    Public Sub Dispose() Implements IHttpModule.Dispose
    End Sub
End Class
