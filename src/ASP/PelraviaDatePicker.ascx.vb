Namespace ASP
    ''' <summary>
    ''' User control class for ~/UserControls/PelraviaDatePicker.ascx that builds its tree in code
    ''' on top of PelraviaDatePicker. The validator stays off until RequiredField is set.
    ''' </summary>
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class usercontrols_tssipldatepicker_ascx
        Inherits Global.Pelravia.UserControls.PelraviaDatePicker

        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            uxDate = New TextBox()
            uxDate.ID = "uxDate"
            uxDate.CssClass = "input"
            Controls.Add(uxDate)
            uxvDate = New RequiredFieldValidator()
            uxvDate.ID = "uxvDate"
            uxvDate.ControlToValidate = "uxDate"
            uxvDate.Display = ValidatorDisplay.None
            uxvDate.Enabled = False
            Controls.Add(uxvDate)
        End Sub

    End Class
End Namespace
