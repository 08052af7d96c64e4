Namespace Pelravia.WebLibrary
    Public Enum eControlState
        Enable
        Disable
        Show
        Hide
        Clear
    End Enum

    Public NotInheritable Class PageHelper

        ''' <summary>
        ''' Enable and Disable switch web controls on and off, Show and Hide set their visibility,
        ''' and Clear empties text controls.
        ''' </summary>
        Public Shared Sub ResetControls(ByVal state As eControlState, ByVal ParamArray controls() As Control)
            For Each ctrl As Control In controls
                Select Case state
                    Case eControlState.Enable, eControlState.Disable
                        CType(ctrl, WebControl).Enabled = (state = eControlState.Enable)
                    Case eControlState.Show, eControlState.Hide
                        ctrl.Visible = (state = eControlState.Show)
                    Case eControlState.Clear
                        CType(ctrl, ITextControl).Text = String.Empty
                End Select
            Next
        End Sub

    End Class
End Namespace
