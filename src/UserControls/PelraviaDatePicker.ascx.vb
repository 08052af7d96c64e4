Namespace Pelravia.UserControls
    ''' <summary>
    ''' Date box with an optional required-field check whose message shows in the page's
    ''' ValidationSummary. The ASP class builds the two child controls.
    ''' </summary>
    Public Class PelraviaDatePicker
        Inherits System.Web.UI.UserControl

        Protected WithEvents uxDate As Global.System.Web.UI.WebControls.TextBox
        Protected WithEvents uxvDate As Global.System.Web.UI.WebControls.RequiredFieldValidator

        Public Property Text As String
            Get
                Return uxDate.Text
            End Get
            Set(ByVal value As String)
                uxDate.Text = value
            End Set
        End Property

        Public Property RequiredField As Boolean
            Get
                Return uxvDate.Enabled
            End Get
            Set(ByVal value As Boolean)
                uxvDate.Enabled = value
            End Set
        End Property

        Public Property ErrorMessage As String
            Get
                Return uxvDate.ErrorMessage
            End Get
            Set(ByVal value As String)
                uxvDate.ErrorMessage = value
            End Set
        End Property

    End Class
End Namespace
