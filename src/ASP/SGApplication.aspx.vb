' Builds the whole control tree of the shipping guarantee application page in code, on top of
' SG_SGApplication, which declares the WithEvents control fields and their handlers.
' FrameworkInitialize calls BuildControlTree, which fixes the master page, theme and event
' validation and registers BuildContent as the content of the master's CPH_HelpDesk placeholder.
' When the master instantiates that template, BuildContent calls the Build functions top-down, so
' every control exists and sits in its field before the later page events run. The content is a
' product radio group, a validation summary and a two-view MultiView: an entry form whose inputs
' are checked by required-field validators, and a search view whose paged grid links each row back
' to this page in select mode. Two shared fields hold the file dependency list, which is built
' once and reused by every instance.
Option Strict On
Option Explicit On

Imports System.Globalization
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace ASP
    ''' <summary>
    ''' Page class that serves ~/SG/SGApplication.aspx. IRequiresSessionState gives its handlers
    ''' read-write access to Session, and each control built below is assigned into a field
    ''' inherited from SG_SGApplication rather than into a field of this class.
    ''' </summary>
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class sg_sgapplication_aspx
        Inherits Global.SG_SGApplication
        Implements System.Web.SessionState.IRequiresSessionState

        ''' <summary>
        ''' Shared by all instances in the application domain. It turns True after the first
        ''' constructor has built the dependency list, and later constructors then skip that work.
        ''' </summary>
        Private Shared initialized As Boolean
        ''' <summary>
        ''' Opaque list returned by GetWrappedFileDependencies and handed to
        ''' AddWrappedFileDependencies on each request. Only those two framework methods look inside
        ''' it.
        ''' </summary>
        Private Shared fileDependencies As Object

        ' The Build functions below fill the WithEvents control fields that SG_SGApplication
        ' declares, each one right after creating the control, so the handlers declared there
        ' with Handles are attached when the field is assigned.

        Public Sub New()
            ' Tells the framework which app-relative path this instance serves. It is used when
            ' resolving app-relative URLs for this page, so it has to match where the .aspx file
            ' lives.
            Me.AppRelativeVirtualPath = "~/SG/SGApplication.aspx"
            ' Only a constructor that finds the flag False builds the list. The ten paths cover
            ' the markup and code files of this page, the master page and the user controls the
            ' page uses.
            If Not initialized Then
                Dim dependencies(9) As String
                dependencies(0) = "~/SG/SGApplication.aspx"
                dependencies(1) = "~/UserControls/VerticalMenu.ascx"
                dependencies(2) = "~/HelpDesk.master"
                dependencies(3) = "~/UserControls/HorizontalMenu.ascx"
                dependencies(4) = "~/UserControls/HorizontalMenu.ascx.vb"
                dependencies(5) = "~/UserControls/VerticalMenu.ascx.vb"
                dependencies(6) = "~/UserControls/PELRAVIADatePicker.ascx.vb"
                dependencies(7) = "~/SG/SGApplication.aspx.vb"
                dependencies(8) = "~/UserControls/PelraviaDatePicker.ascx"
                dependencies(9) = "~/HelpDesk.master.vb"
                ' The flag is set only after fileDependencies has been assigned, so code on this
                ' thread that sees True also sees the list in place.
                fileDependencies = GetWrappedFileDependencies(dependencies)
                initialized = True
            End If
            ' ScriptTimeout is measured in seconds and belongs to the current request, so it is
            ' set on every construction and not only on the first. The framework honours it only
            ' when compilation debug is off.
            Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' With False the framework does not wire Page_Load-style methods by name. Events reach
        ''' handlers only through the Handles clauses on the base class fields, so a handler without
        ''' Handles never runs.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' First of three product selectors. uxLC, uxSG and uxBG share GroupName "Product", so the
        ''' browser lets only one of them be checked. AutoPostBack posts the page as soon as the
        ''' choice changes, and CheckedChanged is then raised on the server.
        ''' </summary>
        Private Function BuildUxLC() As RadioButton
            Dim radio As New RadioButton()
            uxLC = radio
            radio.TemplateControl = Me
            ' ApplyStyleSheetSkin runs before the explicit settings, so the properties assigned
            ' after it overwrite any style-sheet-theme skin values. Skins from the Theme set in
            ' BuildControlTree are applied later by the framework and override both.
            radio.ApplyStyleSheetSkin(Me)
            radio.AutoPostBack = True
            radio.GroupName = "Product"
            radio.ID = "uxLC"
            radio.Text = "Letter Of Credit"
            radio.Font.Bold = True
            Return radio
        End Function

        ''' <summary>
        ''' Same group and postback behaviour as uxLC. Only the text and the initial checked state
        ''' differ.
        ''' </summary>
        Private Function BuildUxSG() As RadioButton
            Dim radio As New RadioButton()
            uxSG = radio
            radio.TemplateControl = Me
            radio.ApplyStyleSheetSkin(Me)
            radio.AutoPostBack = True
            radio.GroupName = "Product"
            radio.ID = "uxSG"
            radio.Font.Bold = True
            radio.Text = "Shipping Guarantee"
            ' uxSG starts checked, so a first visit shows Shipping Guarantee as the selected
            ' product. On a postback the posted group value replaces this default.
            radio.Checked = True
            Return radio
        End Function

        ''' <summary>
        ''' Third member of the Product group. Like uxLC it starts unchecked.
        ''' </summary>
        Private Function BuildUxBG() As RadioButton
            Dim radio As New RadioButton()
            uxBG = radio
            radio.TemplateControl = Me
            radio.ApplyStyleSheetSkin(Me)
            radio.AutoPostBack = True
            radio.GroupName = "Product"
            radio.ID = "uxBG"
            radio.Font.Bold = True
            radio.Text = "Bank Guarantee"
            Return radio
        End Function

        ''' <summary>
        ''' Collects the ErrorMessage of every failing validator in the default validation group.
        ''' Each validator here uses Display None, so this summary is the only place their messages
        ''' appear.
        ''' </summary>
        Private Function BuildUxValidationSummary() As ValidationSummary
            Dim summary As New ValidationSummary()
            uxValidationSummary = summary
            summary.TemplateControl = Me
            summary.ApplyStyleSheetSkin(Me)
            summary.ID = "uxValidationSummary"
            ' List mode shows one message per line. For example, with the name and the currency
            ' both missing, it shows Enter Applicant Name and then Select Goods Currency, in the
            ' order the validators joined the page.
            summary.DisplayMode = ValidationSummaryDisplayMode.List
            summary.Font.Bold = True
            summary.Font.Size = FontUnit.Medium
            summary.ForeColor = System.Drawing.Color.Red
            Return summary
        End Function

        Private Function BuildUxlSGApplicationId() As Label
            Dim lbl As New Label()
            uxlSGApplicationId = lbl
            lbl.ApplyStyleSheetSkin(Me)
            lbl.ID = "uxlSGApplicationId"
            lbl.Font.Bold = True
            lbl.Text = "Shipping Guarantee Application Number :"
            Return lbl
        End Function

        ''' <summary>
        ''' Starts with no Text and shows nothing until Text is assigned. As a Label its value
        ''' carries across postbacks only through view state, not through posted form data.
        ''' </summary>
        Private Function BuildUxSGApplicationNo() As Label
            Dim lbl As New Label()
            uxSGApplicationNo = lbl
            lbl.ApplyStyleSheetSkin(Me)
            lbl.ID = "uxSGApplicationNo"
            lbl.Font.Bold = True
            Return lbl
        End Function

        ''' <summary>
        ''' Placeholder entry with value "0". A new one is created with each request's control tree,
        ''' so it is the first item before any account data is bound.
        ''' </summary>
        Private Function BuildAccountSelectItem() As ListItem
            Dim item As New ListItem()
            item.Value = "0"
            item.Text = "Select"
            Return item
        End Function

        ''' <summary>
        ''' Adds the single static item. Later binding keeps it ahead of the bound rows because the
        ''' list has AppendDataBoundItems set.
        ''' </summary>
        Private Sub BuildAccountItems(ByVal items As ListItemCollection)
            Dim item As ListItem = BuildAccountSelectItem()
            items.Add(item)
        End Sub

        ''' <summary>
        ''' Account picker. Each bound row's AccountId becomes an item value and its
        ''' AccountNumberWithHead becomes the visible text, so SelectedValue returns the id. For
        ''' example, a row with AccountId 17 gives SelectedValue "17", while the placeholder gives
        ''' "0".
        ''' </summary>
        Private Function BuildUxApplicantAccNo() As DropDownList
            Dim dropDown As New DropDownList()
            uxApplicantAccNo = dropDown
            dropDown.ApplyStyleSheetSkin(Me)
            dropDown.ID = "uxApplicantAccNo"
            dropDown.CssClass = "input"
            dropDown.DataValueField = "AccountId"
            dropDown.DataTextField = "AccountNumberWithHead"
            ' A different account choice posts the page at once and raises SelectedIndexChanged on
            ' the server.
            dropDown.AutoPostBack = True
            ' Binding appends to the existing items instead of clearing them. Binding again on a
            ' postback without clearing the list first would repeat the account rows after Select.
            dropDown.AppendDataBoundItems = True
            dropDown.Width = New Unit(250.0R, UnitType.Pixel)
            BuildAccountItems(dropDown.Items)
            Return dropDown
        End Function

        ''' <summary>
        ''' Single-line applicant name box, 500 pixels wide. It is paired with uxvApplicantName
        ''' below.
        ''' </summary>
        Private Function BuildUxApplicantName() As TextBox
            Dim box As New TextBox()
            uxApplicantName = box
            box.ApplyStyleSheetSkin(Me)
            box.ID = "uxApplicantName"
            box.CssClass = "input"
            box.Width = New Unit(500.0R, UnitType.Pixel)
            Return box
        End Function

        ''' <summary>
        ''' Each required validator watches one input. It fails when the posted value, trimmed, is
        ''' blank, so a name made only of spaces also fails.
        ''' </summary>
        Private Function BuildUxvApplicantName() As RequiredFieldValidator
            Dim validator As New RequiredFieldValidator()
            uxvApplicantName = validator
            validator.ApplyStyleSheetSkin(Me)
            ' Display None hides the inline text but leaves the check in force. The validator
            ' still sets Page.IsValid and blocks the client-side submit, and its message goes only
            ' to uxValidationSummary.
            validator.Display = ValidatorDisplay.None
            validator.ID = "uxvApplicantName"
            ' ControlToValidate is looked up by ID in the validator's naming container, so it must
            ' match the ID set in BuildUxApplicantName. Renaming either side breaks the pairing,
            ' and the validator then throws when it checks its properties.
            validator.ControlToValidate = "uxApplicantName"
            validator.ErrorMessage = "Enter Applicant Name"
            Return validator
        End Function

        ''' <summary>
        ''' MultiLine renders the address as a textarea. The required validator below treats it like
        ''' any single-line box.
        ''' </summary>
        Private Function BuildUxApplicantAddress() As TextBox
            Dim box As New TextBox()
            uxApplicantAddress = box
            box.ApplyStyleSheetSkin(Me)
            box.ID = "uxApplicantAddress"
            box.CssClass = "input"
            box.TextMode = TextBoxMode.MultiLine
            box.Width = New Unit(500.0R, UnitType.Pixel)
            Return box
        End Function

        Private Function BuildUxvApplicantAddress() As RequiredFieldValidator
            Dim validator As New RequiredFieldValidator()
            uxvApplicantAddress = validator
            validator.ApplyStyleSheetSkin(Me)
            validator.Display = ValidatorDisplay.None
            validator.ID = "uxvApplicantAddress"
            validator.ControlToValidate = "uxApplicantAddress"
            validator.ErrorMessage = "Enter Applicant Address"
            Return validator
        End Function

        ''' <summary>
        ''' Reference number box, paired with uxvCustomerRefNo. Like most inputs in the form it is
        ''' 170 pixels wide.
        ''' </summary>
        Private Function BuildUxCustomerRefNo() As TextBox
            Dim box As New TextBox()
            uxCustomerRefNo = box
            box.ApplyStyleSheetSkin(Me)
            box.ID = "uxCustomerRefNo"
            box.CssClass = "input"
            box.Width = New Unit(170.0R, UnitType.Pixel)
            Return box
        End Function

        Private Function BuildUxvCustomerRefNo() As RequiredFieldValidator
            Dim validator As New RequiredFieldValidator()
            uxvCustomerRefNo = validator
            validator.ApplyStyleSheetSkin(Me)
            validator.Display = ValidatorDisplay.None
            validator.ID = "uxvCustomerRefNo"
            validator.ControlToValidate = "uxCustomerRefNo"
            validator.ErrorMessage = "Enter Customer Reference No"
            Return validator
        End Function

        ''' <summary>
        ''' No validator is attached to the contact number, so the form can be saved with it blank.
        ''' </summary>
        Private Function BuildUxApplicantContactNo() As TextBox
            Dim box As New TextBox()
            uxApplicantContactNo = box
            box.ApplyStyleSheetSkin(Me)
            box.ID = "uxApplicantContactNo"
            box.CssClass = "input"
            box.Width = New Unit(170.0R, UnitType.Pixel)
            Return box
        End Function

        ''' <summary>
        ''' Shipper name box. It is required through uxvShipperName.
        ''' </summary>
        Private Function BuildUxShipperName() As TextBox
            Dim box As New TextBox()
            uxShipperName = box
            box.ApplyStyleSheetSkin(Me)
            box.ID = "uxShipperName"
            box.CssClass = "input"
            box.Width = New Unit(170.0R, UnitType.Pixel)
            Return box
        End Function

        Private Function BuildUxvShipperName() As RequiredFieldValidator
            Dim validator As New RequiredFieldValidator()
            uxvShipperName = validator
            validator.ApplyStyleSheetSkin(Me)
            validator.Display = ValidatorDisplay.None
            validator.ID = "uxvShipperName"
            validator.ControlToValidate = "uxShipperName"
            validator.ErrorMessage = "Enter Shipper Name"
            Return validator
        End Function

        ''' <summary>
        ''' Shipping company box. It is required through uxvShippingCompanyName.
        ''' </summary>
        Private Function BuildUxShippingCompanyName() As TextBox
            Dim box As New TextBox()
            uxShippingCompanyName = box
            box.ApplyStyleSheetSkin(Me)
            box.ID = "uxShippingCompanyName"
            box.CssClass = "input"
            box.Width = New Unit(170.0R, UnitType.Pixel)
            Return box
        End Function

        Private Function BuildUxvShippingCompanyName() As RequiredFieldValidator
            Dim validator As New RequiredFieldValidator()
            uxvShippingCompanyName = validator
            validator.ApplyStyleSheetSkin(Me)
            validator.Display = ValidatorDisplay.None
            validator.ID = "uxvShippingCompanyName"
            validator.ControlToValidate = "uxShippingCompanyName"
            validator.ErrorMessage = "Enter Shipping Company Name"
            Return validator
        End Function

        ''' <summary>
        ''' Consignee name box. It is required through uxvConsigneeName.
        ''' </summary>
        Private Function BuildUxConsigneeName() As TextBox
            Dim box As New TextBox()
            uxConsigneeName = box
            box.ApplyStyleSheetSkin(Me)
            box.ID = "uxConsigneeName"
            box.CssClass = "input"
            box.Width = New Unit(170.0R, UnitType.Pixel)
            Return box
        End Function

        Private Function BuildUxvConsigneeName() As RequiredFieldValidator
            Dim validator As New RequiredFieldValidator()
            uxvConsigneeName = validator
            validator.ApplyStyleSheetSkin(Me)
            validator.Display = ValidatorDisplay.None
            validator.ID = "uxvConsigneeName"
            validator.ControlToValidate = "uxConsigneeName"
            validator.ErrorMessage = "Enter Consignee Name"
            Return validator
        End Function

        ''' <summary>
        ''' The consignee address is a 170-pixel textarea, narrower than the applicant address.
        ''' </summary>
        Private Function BuildUxConsigneeAddress() As TextBox
            Dim box As New TextBox()
            uxConsigneeAddress = box
            box.ApplyStyleSheetSkin(Me)
            box.ID = "uxConsigneeAddress"
            box.CssClass = "input"
            box.TextMode = TextBoxMode.MultiLine
            box.Width = New Unit(170.0R, UnitType.Pixel)
            Return box
        End Function

        Private Function BuildUxvConsigneeAddress() As RequiredFieldValidator
            Dim validator As New RequiredFieldValidator()
            uxvConsigneeAddress = validator
            validator.ApplyStyleSheetSkin(Me)
            validator.Display = ValidatorDisplay.None
            validator.ID = "uxvConsigneeAddress"
            validator.ControlToValidate = "uxConsigneeAddress"
            validator.ErrorMessage = "Enter Consignee Address"
            Return validator
        End Function

        ''' <summary>
        ''' Bill of lading box. It is required through uxvBillOfLadingNo.
        ''' </summary>
        Private Function BuildUxBillOfLadingNo() As TextBox
            Dim box As New TextBox()
            uxBillOfLadingNo = box
            box.ApplyStyleSheetSkin(Me)
            box.ID = "uxBillOfLadingNo"
            box.CssClass = "input"
            box.Width = New Unit(170.0R, UnitType.Pixel)
            Return box
        End Function

        Private Function BuildUxvBillOfLadingNo() As RequiredFieldValidator
            Dim validator As New RequiredFieldValidator()
            uxvBillOfLadingNo = validator
            validator.ApplyStyleSheetSkin(Me)
            validator.Display = ValidatorDisplay.None
            validator.ID = "uxvBillOfLadingNo"
            validator.ControlToValidate = "uxBillOfLadingNo"
            validator.ErrorMessage = "Enter Bill Of Lading No"
            Return validator
        End Function

        ''' <summary>
        ''' Vessel name box. It is required through uxvVesselName.
        ''' </summary>
        Private Function BuildUxVesselName() As TextBox
            Dim box As New TextBox()
            uxVesselName = box
            box.ApplyStyleSheetSkin(Me)
            box.ID = "uxVesselName"
            box.CssClass = "input"
            box.Width = New Unit(170.0R, UnitType.Pixel)
            Return box
        End Function

        Private Function BuildUxvVesselName() As RequiredFieldValidator
            Dim validator As New RequiredFieldValidator()
            uxvVesselName = validator
            validator.ApplyStyleSheetSkin(Me)
            validator.Display = ValidatorDisplay.None
            validator.ID = "uxvVesselName"
            validator.ControlToValidate = "uxVesselName"
            validator.ErrorMessage = "Enter Vessel Name"
            Return validator
        End Function

        ''' <summary>
        ''' Voyage or flight number box. It is required through uxvVoyageFlightNo.
        ''' </summary>
        Private Function BuildUxVoyageFlightNo() As TextBox
            Dim box As New TextBox()
            uxVoyageFlightNo = box
            box.ApplyStyleSheetSkin(Me)
            box.ID = "uxVoyageFlightNo"
            box.CssClass = "input"
            box.Width = New Unit(170.0R, UnitType.Pixel)
            Return box
        End Function

        Private Function BuildUxvVoyageFlightNo() As RequiredFieldValidator
            Dim validator As New RequiredFieldValidator()
            uxvVoyageFlightNo = validator
            validator.ApplyStyleSheetSkin(Me)
            validator.Display = ValidatorDisplay.None
            validator.ID = "uxvVoyageFlightNo"
            validator.ControlToValidate = "uxVoyageFlightNo"
            validator.ErrorMessage = "Enter Voyage Flight No"
            Return validator
        End Function

        ''' <summary>
        ''' The shipment date uses a user control instead of a TextBox. InitializeAsUserControl runs
        ''' first, so the control is bound to the page and set up as if it were declared in markup
        ''' before any of its properties are assigned.
        ''' </summary>
        Private Function BuildUxShipmentDate() As usercontrols_tssipldatepicker_ascx
            Dim datePicker As New usercontrols_tssipldatepicker_ascx()
            uxShipmentDate = datePicker
            datePicker.InitializeAsUserControl(Me.Page)
            ' No RequiredFieldValidator is built for the date. The required check and its message
            ' are handed to the user control itself through RequiredField and ErrorMessage.
            datePicker.RequiredField = True
            datePicker.ErrorMessage = "Select Shipping Date"
            datePicker.ID = "uxShipmentDate"
            Return datePicker
        End Function

        ''' <summary>
        ''' Goods description is a 500-pixel textarea. It is required through uxvGoodsDescription.
        ''' </summary>
        Private Function BuildUxGoodsDescription() As TextBox
            Dim box As New TextBox()
            uxGoodsDescription = box
            box.ApplyStyleSheetSkin(Me)
            box.ID = "uxGoodsDescription"
            box.CssClass = "input"
            box.TextMode = TextBoxMode.MultiLine
            box.Width = New Unit(500.0R, UnitType.Pixel)
            Return box
        End Function

        Private Function BuildUxvGoodsDescription() As RequiredFieldValidator
            Dim validator As New RequiredFieldValidator()
            uxvGoodsDescription = validator
            validator.ApplyStyleSheetSkin(Me)
            validator.Display = ValidatorDisplay.None
            validator.ID = "uxvGoodsDescription"
            validator.ControlToValidate = "uxGoodsDescription"
            validator.ErrorMessage = "Enter Goods Description"
            Return validator
        End Function

        ''' <summary>
        ''' Quantity box that carries a keystroke filter for the browser.
        ''' </summary>
        Private Function BuildUxGoodsQty() As TextBox
            Dim box As New TextBox()
            uxGoodsQty = box
            box.ApplyStyleSheetSkin(Me)
            box.ID = "uxGoodsQty"
            box.CssClass = "input"
            box.Width = New Unit(170.0R, UnitType.Pixel)
            ' onKeyPress is written as a raw HTML attribute. The browser calls MaskMoney on each
            ' key, and when that call returns false the key is discarded, so the rendered page
            ' must define a MaskMoney function.
            CType(box, IAttributeAccessor).SetAttribute("onKeyPress", "return MaskMoney(event);")
            Return box
        End Function

        Private Function BuildUxvGoodsQty() As RequiredFieldValidator
            Dim validator As New RequiredFieldValidator()
            uxvGoodsQty = validator
            validator.ApplyStyleSheetSkin(Me)
            validator.Display = ValidatorDisplay.None
            validator.ID = "uxvGoodsQty"
            validator.ControlToValidate = "uxGoodsQty"
            validator.ErrorMessage = "Enter Goods Quantity"
            Return validator
        End Function

        ''' <summary>
        ''' Amount box with the same keystroke filter as uxGoodsQty. It is required through
        ''' uxvGoodsAmount.
        ''' </summary>
        Private Function BuildUxGoodsAmount() As TextBox
            Dim box As New TextBox()
            uxGoodsAmount = box
            box.ApplyStyleSheetSkin(Me)
            box.ID = "uxGoodsAmount"
            box.CssClass = "input"
            CType(box, IAttributeAccessor).SetAttribute("onKeyPress", "return MaskMoney(event);")
            box.Width = New Unit(170.0R, UnitType.Pixel)
            Return box
        End Function

        Private Function BuildUxvGoodsAmount() As RequiredFieldValidator
            Dim validator As New RequiredFieldValidator()
            uxvGoodsAmount = validator
            validator.ApplyStyleSheetSkin(Me)
            validator.Display = ValidatorDisplay.None
            validator.ID = "uxvGoodsAmount"
            validator.ControlToValidate = "uxGoodsAmount"
            validator.ErrorMessage = "Enter Goods Amount"
            Return validator
        End Function

        ''' <summary>
        ''' Same "0"/Select placeholder as the account list, built separately for the currency list.
        ''' </summary>
        Private Function BuildCurrencySelectItem() As ListItem
            Dim item As New ListItem()
            item.Value = "0"
            item.Text = "Select"
            Return item
        End Function

        Private Sub BuildCurrencyItems(ByVal items As ListItemCollection)
            Dim item As ListItem = BuildCurrencySelectItem()
            items.Add(item)
        End Sub

        ''' <summary>
        ''' Currency picker. Unlike uxApplicantAccNo it does not post back on change, so a new
        ''' currency reaches the server only with the next submit.
        ''' </summary>
        Private Function BuildUxGoodsCurrency() As DropDownList
            Dim dropDown As New DropDownList()
            uxGoodsCurrency = dropDown
            dropDown.ApplyStyleSheetSkin(Me)
            dropDown.ID = "uxGoodsCurrency"
            dropDown.CssClass = "input"
            dropDown.Width = New Unit(170.0R, UnitType.Pixel)
            ' Keeps the Select item in front when currency data is bound.
            dropDown.AppendDataBoundItems = True
            BuildCurrencyItems(dropDown.Items)
            Return dropDown
        End Function

        Private Function BuildUxvGoodsCurrency() As RequiredFieldValidator
            Dim validator As New RequiredFieldValidator()
            uxvGoodsCurrency = validator
            validator.ApplyStyleSheetSkin(Me)
            validator.Display = ValidatorDisplay.None
            ' InitialValue "0" makes the check fail while the Select item (value "0") is chosen
            ' and pass for any other value. For example, SelectedValue "0" reports Select Goods
            ' Currency, while a bound value such as "3" passes.
            validator.InitialValue = "0"
            validator.ID = "uxvGoodsCurrency"
            validator.ControlToValidate = "uxGoodsCurrency"
            validator.ErrorMessage = "Select Goods Currency"
            Return validator
        End Function

        ''' <summary>
        ''' Loading and discharge places have no validators, so either may be left blank.
        ''' </summary>
        Private Function BuildUxPlaceOfLoading() As TextBox
            Dim box As New TextBox()
            uxPlaceOfLoading = box
            box.ApplyStyleSheetSkin(Me)
            box.ID = "uxPlaceOfLoading"
            box.CssClass = "input"
            box.Width = New Unit(170.0R, UnitType.Pixel)
            Return box
        End Function

        Private Function BuildUxPlaceOfDischarge() As TextBox
            Dim box As New TextBox()
            uxPlaceOfDischarge = box
            box.ApplyStyleSheetSkin(Me)
            box.ID = "uxPlaceOfDischarge"
            box.CssClass = "input"
            box.Width = New Unit(170.0R, UnitType.Pixel)
            Return box
        End Function

        ''' <summary>
        ''' These three radios share GroupName ShippingDocument, separate from the Product group, so
        ''' picking one of them leaves the product choice alone. None starts checked, and each posts
        ''' the page when it is selected.
        ''' </summary>
        Private Function BuildUxRBIsLetterOfCredit() As RadioButton
            Dim radio As New RadioButton()
            uxRBIsLetterOfCredit = radio
            radio.ApplyStyleSheetSkin(Me)
            radio.ID = "uxRBIsLetterOfCredit"
            radio.GroupName = "ShippingDocument"
            radio.AutoPostBack = True
            radio.Text = "Is Letter Of Credit"
            Return radio
        End Function

        ''' <summary>
        ''' Companion box for the radio above. With Visible False it is neither rendered nor read
        ''' from the posted form until server code makes it visible.
        ''' </summary>
        Private Function BuildUxTXTIsLetterOfCredit() As TextBox
            Dim box As New TextBox()
            uxTXTIsLetterOfCredit = box
            box.ApplyStyleSheetSkin(Me)
            box.ID = "uxTXTIsLetterOfCredit"
            box.Visible = False
            Return box
        End Function

        ''' <summary>
        ''' Second ShippingDocument option. Selecting it clears the other two in the browser.
        ''' </summary>
        Private Function BuildUxRBIsCollectionBillNo() As RadioButton
            Dim radio As New RadioButton()
            uxRBIsCollectionBillNo = radio
            radio.ApplyStyleSheetSkin(Me)
            radio.ID = "uxRBIsCollectionBillNo"
            radio.GroupName = "ShippingDocument"
            radio.AutoPostBack = True
            radio.Text = "Is Collection Bill No"
            Return radio
        End Function

        ''' <summary>
        ''' Hidden companion box for the collection bill option, with the same visibility rule as
        ''' uxTXTIsLetterOfCredit.
        ''' </summary>
        Private Function BuildUxTXTIsCollectionBillNo() As TextBox
            Dim box As New TextBox()
            uxTXTIsCollectionBillNo = box
            box.ApplyStyleSheetSkin(Me)
            box.ID = "uxTXTIsCollectionBillNo"
            box.Visible = False
            Return box
        End Function

        ''' <summary>
        ''' Third ShippingDocument option.
        ''' </summary>
        Private Function BuildUxRBIsOtherRefNo() As RadioButton
            Dim radio As New RadioButton()
            uxRBIsOtherRefNo = radio
            radio.ApplyStyleSheetSkin(Me)
            radio.ID = "uxRBIsOtherRefNo"
            radio.GroupName = "ShippingDocument"
            radio.AutoPostBack = True
            radio.Text = "Is Other Reference No"
            Return radio
        End Function

        ''' <summary>
        ''' Hidden companion box for the other reference option.
        ''' </summary>
        Private Function BuildUxTXTIsOtherRefNo() As TextBox
            Dim box As New TextBox()
            uxTXTIsOtherRefNo = box
            box.ApplyStyleSheetSkin(Me)
            box.ID = "uxTXTIsOtherRefNo"
            box.Visible = False
            Return box
        End Function

        ''' <summary>
        ''' Save and Update keep CausesValidation at its default True. Clicking them runs every
        ''' validator, and the server click handler still runs but sees Page.IsValid False when a
        ''' required field is missing. With client script enabled, the browser also stops the
        ''' submit.
        ''' </summary>
        Private Function BuildUxSave() As Button
            Dim btn As New Button()
            uxSave = btn
            btn.ApplyStyleSheetSkin(Me)
            btn.ID = "uxSave"
            btn.CssClass = "submit"
            btn.Text = "Save"
            btn.Width = New Unit(75.0R, UnitType.Pixel)
            Return btn
        End Function

        ''' <summary>
        ''' Update validates the same way as Save.
        ''' </summary>
        Private Function BuildUxUpdate() As Button
            Dim btn As New Button()
            uxUpdate = btn
            btn.ApplyStyleSheetSkin(Me)
            btn.ID = "uxUpdate"
            btn.CssClass = "submit"
            btn.Text = "Update"
            btn.Width = New Unit(75.0R, UnitType.Pixel)
            Return btn
        End Function

        Private Function BuildUxDelete() As Button
            Dim btn As New Button()
            uxDelete = btn
            btn.ApplyStyleSheetSkin(Me)
            btn.ID = "uxDelete"
            btn.CssClass = "submit"
            btn.Text = "Delete"
            btn.Width = New Unit(75.0R, UnitType.Pixel)
            ' Delete, Search and Cancel skip validation, so they post the page even when the
            ' required fields are blank.
            btn.CausesValidation = False
            Return btn
        End Function

        Private Function BuildUxSearch() As Button
            Dim btn As New Button()
            uxSearch = btn
            btn.ApplyStyleSheetSkin(Me)
            btn.ID = "uxSearch"
            btn.CssClass = "submit"
            btn.Text = "Search"
            btn.Width = New Unit(75.0R, UnitType.Pixel)
            btn.CausesValidation = False
            Return btn
        End Function

        Private Function BuildUxCancel() As Button
            Dim btn As New Button()
            uxCancel = btn
            btn.ApplyStyleSheetSkin(Me)
            btn.ID = "uxCancel"
            btn.CssClass = "submit"
            btn.Text = "Cancel"
            btn.Width = New Unit(75.0R, UnitType.Pixel)
            btn.CausesValidation = False
            Return btn
        End Function

        ''' <summary>
        ''' Entry form view, index 0 of uxSGApplicationMV. Controls are added through
        ''' IParserAccessor in render order, and the LiteralControl pieces between them carry the
        ''' table markup, so moving a Build call moves that control into another table cell.
        ''' </summary>
        Private Function BuildUxMainView() As View
            Dim mainView As New View()
            uxMainView = mainView
            mainView.ID = "uxMainView"
            Dim parser As IParserAccessor = mainView
            ' Each literal is a fragment of HTML that forms a valid table only together with its
            ' neighbours. A cell opened in one literal is closed in the literal after the next
            ' control.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf &
                "            <table border=""0"" cellpadding=""0"" cellspacing=""0"" width=""100%"">" & vbCrLf &
                "                <tr class=""bg2"">" & vbCrLf &
                "                    <td class=""bold"" style=""width: 290px; border:0"">" & vbCrLf &
                "                        "))
            ' The caption and the number label share the first row, in two cells.
            parser.AddParsedSubObject(BuildUxlSGApplicationId())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf &
                "                                </td>" & vbCrLf &
                "                                <td class=""bold"" style="" border:0;"">" & vbCrLf &
                "                                    "))
            parser.AddParsedSubObject(BuildUxSGApplicationNo())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf &
                "                    </td>" & vbCrLf &
                "                </tr>" & vbCrLf &
                "                <tr class=""bg2"">" & vbCrLf &
                "                    <td class=""bold"" style=""width: 290px; border:0"">" & vbCrLf &
                "                        Applicant Account No" & vbCrLf &
                "                    </td>" & vbCrLf &
                "                    <td style="" border:0;"">" & vbCrLf &
                "                        "))
            ' The account list sits alone in its cell, with no validator after it.
            parser.AddParsedSubObject(BuildUxApplicantAccNo())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf &
                "                    </td>" & vbCrLf &
                "                </tr>" & vbCrLf &
                "                <tr class=""bg1"">" & vbCrLf &
                "                    <td class=""bold"" style=""border:0;"">" & vbCrLf &
                "                        Applicant Name" & vbCrLf &
                "                    </td>" & vbCrLf &
                "                    <td style="" border:0;"">" & vbCrLf &
                "                        "))
            parser.AddParsedSubObject(BuildUxApplicantName())
            ' Whitespace between an input and its validator. It changes only the rendered HTML
            ' layout.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        "))
            parser.AddParsedSubObject(BuildUxvApplicantName())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf &
                "                    </td>" & vbCrLf &
                "                </tr>" & vbCrLf &
                "                <tr class=""bg2"">" & vbCrLf &
                "                    <td class=""bold"" style=""vertical-align: top; border:0;"">" & vbCrLf &
                "                        Applicant Address" & vbCrLf &
                "                    </td>" & vbCrLf &
                "                    <td style="" border:0;"">" & vbCrLf &
                "                        "))
            parser.AddParsedSubObject(BuildUxApplicantAddress())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        "))
            parser.AddParsedSubObject(BuildUxvApplicantAddress())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf &
                "                    </td>" & vbCrLf &
                "                </tr>" & vbCrLf &
                "                <tr class=""bg1"">" & vbCrLf &
                "                    <td class=""bold"" style=""width: 290px; border:0;"">" & vbCrLf &
                "                        Customer Ref No" & vbCrLf &
                "                    </td>" & vbCrLf &
                "                    <td style=""border:0;"">" & vbCrLf &
                "                        "))
            parser.AddParsedSubObject(BuildUxCustomerRefNo())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        "))
            parser.AddParsedSubObject(BuildUxvCustomerRefNo())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf &
                "                    </td>" & vbCrLf &
                "                </tr>" & vbCrLf &
                "                <tr class=""bg2"">" & vbCrLf &
                "                    <td class=""bold"" style=""width: 290px; border:0;"">" & vbCrLf &
                "                        Applicant ContactNo" & vbCrLf &
                "                    </td>" & vbCrLf &
                "                    <td style=""border:0;"">" & vbCrLf &
                "                        "))
            parser.AddParsedSubObject(BuildUxApplicantContactNo())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf &
                "                    </td>" & vbCrLf &
                "                </tr>" & vbCrLf &
                "                <tr class=""bg1"">" & vbCrLf &
                "                    <td class=""bold"" style=""border:0;"">" & vbCrLf &
                "                        Shipper Name" & vbCrLf &
                "                    </td>" & vbCrLf &
                "                    <td style=""border:0;"">" & vbCrLf &
                "                        "))
            parser.AddParsedSubObject(BuildUxShipperName())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        "))
            parser.AddParsedSubObject(BuildUxvShipperName())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf &
                "                    </td>" & vbCrLf &
                "                </tr>" & vbCrLf &
                "                <tr class=""bg2"">" & vbCrLf &
                "                    <td class=""bold"" style=""border:0;"">" & vbCrLf &
                "                        Shipping Company Name" & vbCrLf &
                "                    </td>" & vbCrLf &
                "                    <td style=""border:0;"">" & vbCrLf &
                "                        "))
            parser.AddParsedSubObject(BuildUxShippingCompanyName())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        "))
            parser.AddParsedSubObject(BuildUxvShippingCompanyName())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf &
                "                    </td>" & vbCrLf &
                "                </tr>" & vbCrLf &
                "                <tr class=""bg1"">" & vbCrLf &
                "                    <td class=""bold"" style=""border:0;"">" & vbCrLf &
                "                        Consignee Name" & vbCrLf &
                "                    </td>" & vbCrLf &
                "                    <td style=""border:0;"">" & vbCrLf &
                "                        "))
            parser.AddParsedSubObject(BuildUxConsigneeName())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        "))
            parser.AddParsedSubObject(BuildUxvConsigneeName())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf &
                "                    </td>" & vbCrLf &
                "                </tr>" & vbCrLf &
                "                <tr class=""bg2"">" & vbCrLf &
                "                    <td class=""bold"" style=""border:0;"">" & vbCrLf &
                "                        Consignee Address" & vbCrLf &
                "                    </td>" & vbCrLf &
                "                    <td style=""border:0;"">" & vbCrLf &
                "                        "))
            parser.AddParsedSubObject(BuildUxConsigneeAddress())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        "))
            parser.AddParsedSubObject(BuildUxvConsigneeAddress())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf &
                "                    </td>" & vbCrLf &
                "                </tr>" & vbCrLf &
                "                <tr class=""bg1"">" & vbCrLf &
                "                    <td class=""bold"" style=""border:0;"">" & vbCrLf &
                "                        Bill Of Lading No" & vbCrLf &
                "                    </td>" & vbCrLf &
                "                    <td style=""border:0;"">" & vbCrLf &
                "                        "))
            parser.AddParsedSubObject(BuildUxBillOfLadingNo())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        "))
            parser.AddParsedSubObject(BuildUxvBillOfLadingNo())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf &
                "                    </td>" & vbCrLf &
                "                </tr>" & vbCrLf &
                "                <tr class=""bg2"">" & vbCrLf &
                "                    <td class=""bold"" style=""border:0;"">" & vbCrLf &
                "                        Vessel Name" & vbCrLf &
                "                    </td>" & vbCrLf &
                "                    <td style=""border:0;"">" & vbCrLf &
                "                        "))
            parser.AddParsedSubObject(BuildUxVesselName())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        "))
            parser.AddParsedSubObject(BuildUxvVesselName())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf &
                "                    </td>" & vbCrLf &
                "                </tr>" & vbCrLf &
                "                <tr class=""bg1"">" & vbCrLf &
                "                    <td class=""bold"" style=""border:0;"">" & vbCrLf &
                "                        Voyage Flight No" & vbCrLf &
                "                    </td>" & vbCrLf &
                "                    <td style=""border:0;"">" & vbCrLf &
                "                        "))
            parser.AddParsedSubObject(BuildUxVoyageFlightNo())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        "))
            parser.AddParsedSubObject(BuildUxvVoyageFlightNo())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf &
                "                    </td>" & vbCrLf &
                "                </tr>" & vbCrLf &
                "                <tr class=""bg2"">" & vbCrLf &
                "                    <td class=""bold"" style=""border:0;"">" & vbCrLf &
                "                        Shipment Date" & vbCrLf &
                "                    </td>" & vbCrLf &
                "                    <td style=""border:0;"">" & vbCrLf &
                "                        "))
            ' The date picker adds its own markup inside the cell, like an input control.
            parser.AddParsedSubObject(BuildUxShipmentDate())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf &
                "                    </td>" & vbCrLf &
                "                </tr>" & vbCrLf &
                "                <tr class=""bg1"">" & vbCrLf &
                "                    <td class=""bold"" style=""vertical-align: top; border:0;"">" & vbCrLf &
                "                        Goods Description" & vbCrLf &
                "                    </td>" & vbCrLf &
                "                    <td style=""border:0;"">" & vbCrLf &
                "                        "))
            parser.AddParsedSubObject(BuildUxGoodsDescription())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        "))
            parser.AddParsedSubObject(BuildUxvGoodsDescription())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf &
                "                    </td>" & vbCrLf &
                "                </tr>" & vbCrLf &
                "                <tr class=""bg1"">" & vbCrLf &
                "                    <td class=""bold"" style=""border:0;"">" & vbCrLf &
                "                        Goods Qty" & vbCrLf &
                "                    </td>" & vbCrLf &
                "                    <td style=""border:0;"">" & vbCrLf &
                "                        "))
            parser.AddParsedSubObject(BuildUxGoodsQty())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        "))
            parser.AddParsedSubObject(BuildUxvGoodsQty())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf &
                "                    </td>" & vbCrLf &
                "                </tr>" & vbCrLf &
                "                <tr class=""bg2"">" & vbCrLf &
                "                    <td class=""bold"" style=""border:0;"">" & vbCrLf &
                "                        Goods Amount" & vbCrLf &
                "                    </td>" & vbCrLf &
                "                    <td style=""border:0;"">" & vbCrLf &
                "                        "))
            parser.AddParsedSubObject(BuildUxGoodsAmount())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        "))
            parser.AddParsedSubObject(BuildUxvGoodsAmount())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf &
                "                    </td>" & vbCrLf &
                "                </tr>" & vbCrLf &
                "                <tr class=""bg1"">" & vbCrLf &
                "                    <td class=""bold"" style=""border:0;"">" & vbCrLf &
                "                        Goods Currency" & vbCrLf &
                "                    </td>" & vbCrLf &
                "                    <td style=""border:0;"">" & vbCrLf &
                "                        "))
            ' Currency list followed by the validator that rejects the Select item.
            parser.AddParsedSubObject(BuildUxGoodsCurrency())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        "))
            parser.AddParsedSubObject(BuildUxvGoodsCurrency())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf &
                "                    </td>" & vbCrLf &
                "                </tr>" & vbCrLf &
                "                <tr class=""bg2"">" & vbCrLf &
                "                    <td class=""bold"" style=""border:0;"">" & vbCrLf &
                "                        Place Of Loading" & vbCrLf &
                "                    </td>" & vbCrLf &
                "                    <td style=""border:0;"">" & vbCrLf &
                "                        "))
            parser.AddParsedSubObject(BuildUxPlaceOfLoading())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf &
                "                    </td>" & vbCrLf &
                "                </tr>" & vbCrLf &
                "                <tr class=""bg1"">" & vbCrLf &
                "                    <td class=""bold"" style=""border:0;"">" & vbCrLf &
                "                        Place Of Discharge" & vbCrLf &
                "                    </td>" & vbCrLf &
                "                    <td style=""border:0;"">" & vbCrLf &
                "                        "))
            parser.AddParsedSubObject(BuildUxPlaceOfDischarge())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf &
                "                    </td>" & vbCrLf &
                "                </tr>" & vbCrLf &
                "                <tr class=""bg2"">" & vbCrLf &
                "                    <td class=""bold"" style=""border:0;"">" & vbCrLf &
                "                        "))
            ' From here on, each ShippingDocument radio and its hidden text box share a row: the
            ' radio in the first cell and the box in the second.
            parser.AddParsedSubObject(BuildUxRBIsLetterOfCredit())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf &
                "                                    </td>" & vbCrLf &
                "                                    <td class=""bold"" style=""border:0;"">" & vbCrLf &
                "                                        "))
            parser.AddParsedSubObject(BuildUxTXTIsLetterOfCredit())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf &
                "                                    </td>" & vbCrLf &
                "                                </tr>" & vbCrLf &
                "                                <tr class=""bg2"">" & vbCrLf &
                "                                    <td class=""bold"" style=""border:0;"">" & vbCrLf &
                "                                        "))
            parser.AddParsedSubObject(BuildUxRBIsCollectionBillNo())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf &
                "                                    </td>" & vbCrLf &
                "                                    <td class=""bold"" style=""border:0;"">" & vbCrLf &
                "                                        "))
            parser.AddParsedSubObject(BuildUxTXTIsCollectionBillNo())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf &
                "                                    </td>" & vbCrLf &
                "                                </tr>" & vbCrLf &
                "                                <tr class=""bg1"">" & vbCrLf &
                "                                    <td class=""bold"" style=""border:0;"">" & vbCrLf &
                "                                        "))
            parser.AddParsedSubObject(BuildUxRBIsOtherRefNo())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf &
                "                                    </td>" & vbCrLf &
                "                                    <td class=""bold"" style=""border:0;"">" & vbCrLf &
                "                                        "))
            parser.AddParsedSubObject(BuildUxTXTIsOtherRefNo())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf &
                "                    </td>" & vbCrLf &
                "                </tr>" & vbCrLf &
                "                <tr class=""bg2"">" & vbCrLf &
                "                    <td class=""bold"" colspan=""2"" style=""border:0;"">" & vbCrLf &
                "                        "))
            ' All five action buttons share one cell that spans both columns. They render in the
            ' order added, separated only by whitespace.
            parser.AddParsedSubObject(BuildUxSave())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
            parser.AddParsedSubObject(BuildUxUpdate())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
            parser.AddParsedSubObject(BuildUxDelete())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
            parser.AddParsedSubObject(BuildUxSearch())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
            parser.AddParsedSubObject(BuildUxCancel())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf &
                "                    </td>" & vbCrLf &
                "                </tr>" & vbCrLf &
                "            </table>" & vbCrLf &
                "        "))
            Return mainView
        End Function

        ''' <summary>
        ''' Builds the literal for one grid row's Select link. DataBoundLiteralControl(4, 3) holds
        ''' four static strings and three bound strings and renders them alternately: static 0,
        ''' bound 0, static 1, bound 1, static 2, bound 2, static 3.
        ''' </summary>
        Private Function BuildSelectLinkLiteral() As DataBoundLiteralControl
            Dim link As New DataBoundLiteralControl(4, 3)
            link.TemplateControl = Me
            ' Each static piece stops exactly where a bound value goes, so the sgid, Source and
            ' MenuCaption values fill the query string in that order.
            link.SetStaticString(0, vbCrLf & "                                        <a href='SGApplication.aspx?openmode=select&sgid=")
            link.SetStaticString(1, "&Source=")
            link.SetStaticString(2, "&MenuCaption=")
            ' The last piece closes the href attribute and wraps the select image. The image path
            ' is relative to the page's own URL.
            link.SetStaticString(3, "'>" & vbCrLf &
                "                                            <img src=""../App_Themes/bank_theme1/Images/grid_select.gif"" />" & vbCrLf &
                "                                            " & vbCrLf &
                "                                        </a>" & vbCrLf &
                "                                    ")
            ' DataBinding fires on each row's own copy as the grid binds that row, filling the
            ' three bound strings from that row.
            AddHandler link.DataBinding, AddressOf DataBindSelectLink
            Return link
        End Function

        ''' <summary>
        ''' Fills the link's bound strings for the current row. For a row with SGApplicationId 42,
        ''' on a request whose Source is Home Page and MenuCaption is SG, the href becomes
        ''' SGApplication.aspx?openmode=select&amp;sgid=42&amp;Source=Home+Page&amp;MenuCaption=SG.
        ''' Source and MenuCaption are URL-encoded, but the id is written as it is.
        ''' </summary>
        Public Sub DataBindSelectLink(ByVal sender As Object, ByVal e As EventArgs)
            Dim link As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
            ' Me.Eval reads from the data item the page is currently binding, which during row
            ' binding is that row's record. The value is converted with the current culture.
            link.SetDataBoundString(0, Convert.ToString(Me.Eval("SGApplicationId"), CultureInfo.CurrentCulture))
            ' Request("Source") searches the query string, form, cookies and server variables in
            ' turn. A missing key gives Nothing, which Convert.ToString turns into no text,
            ' leaving &Source= with nothing after it.
            link.SetDataBoundString(1, HttpUtility.UrlEncode(Convert.ToString(Request("Source"), CultureInfo.CurrentCulture)))
            link.SetDataBoundString(2, HttpUtility.UrlEncode(Convert.ToString(Request("MenuCaption"), CultureInfo.CurrentCulture)))
        End Sub

        ''' <summary>
        ''' Template body that runs once for each grid row. It creates a new link literal in that
        ''' row's cell, so rows never share a control or a handler.
        ''' </summary>
        Private Sub BuildSelectLinkTemplate(ByVal container As Control)
            Dim link As DataBoundLiteralControl = BuildSelectLinkLiteral()
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(link)
        End Sub

        ''' <summary>
        ''' The Select header is centred and uses the grid-1 class.
        ''' </summary>
        Private Sub BuildSelectHeaderStyle(ByVal style As TableItemStyle)
            style.HorizontalAlign = HorizontalAlign.Center
            style.CssClass = "grid-1"
        End Sub

        ''' <summary>
        ''' Fixes the Select column at 40 pixels.
        ''' </summary>
        Private Sub BuildSelectItemStyle(ByVal style As TableItemStyle)
            style.Width = New Unit(40.0R, UnitType.Pixel)
        End Sub

        ''' <summary>
        ''' Select column. CompiledBindableTemplateBuilder calls BuildSelectLinkTemplate each time a
        ''' row is created, and the Nothing argument means no values are extracted back for two-way
        ''' binding.
        ''' </summary>
        Private Function BuildSelectField() As TemplateField
            Dim field As New TemplateField()
            field.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf BuildSelectLinkTemplate), Nothing)
            field.HeaderText = "Select"
            BuildSelectHeaderStyle(field.HeaderStyle)
            BuildSelectItemStyle(field.ItemStyle)
            Return field
        End Function

        Private Sub BuildApplicantNameHeaderStyle(ByVal style As TableItemStyle)
            style.CssClass = "grid-1"
            style.HorizontalAlign = HorizontalAlign.Left
        End Sub

        ''' <summary>
        ''' Each bound column below reads one field of the row's record by name, and a DataField
        ''' missing from the bound data throws when the grid binds. Every header style sets class
        ''' grid-1 and left alignment.
        ''' </summary>
        Private Function BuildApplicantNameField() As BoundField
            Dim column As New BoundField()
            column.DataField = "ApplicantName"
            column.HeaderText = "Applicant Name"
            BuildApplicantNameHeaderStyle(column.HeaderStyle)
            Return column
        End Function

        Private Sub BuildApplicantAccountNoHeaderStyle(ByVal style As TableItemStyle)
            style.CssClass = "grid-1"
            style.HorizontalAlign = HorizontalAlign.Left
        End Sub

        ''' <summary>
        ''' Shows the field ApplicantAccountNo from each record, which is a different name from the
        ''' AccountNumberWithHead text used by the account dropdown.
        ''' </summary>
        Private Function BuildApplicantAccountNoField() As BoundField
            Dim column As New BoundField()
            column.DataField = "ApplicantAccountNo"
            column.HeaderText = "Applicant Account No"
            BuildApplicantAccountNoHeaderStyle(column.HeaderStyle)
            Return column
        End Function

        Private Sub BuildCustomerRefNoHeaderStyle(ByVal style As TableItemStyle)
            style.CssClass = "grid-1"
            style.HorizontalAlign = HorizontalAlign.Left
        End Sub

        Private Function BuildCustomerRefNoField() As BoundField
            Dim column As New BoundField()
            column.DataField = "CustomerRefNo"
            column.HeaderText = "Customer Ref No"
            BuildCustomerRefNoHeaderStyle(column.HeaderStyle)
            Return column
        End Function

        Private Sub BuildApplicantContactNoHeaderStyle(ByVal style As TableItemStyle)
            style.CssClass = "grid-1"
            style.HorizontalAlign = HorizontalAlign.Left
        End Sub

        Private Function BuildApplicantContactNoField() As BoundField
            Dim column As New BoundField()
            column.DataField = "ApplicantContactNo"
            column.HeaderText = "Applicant ContactNo"
            BuildApplicantContactNoHeaderStyle(column.HeaderStyle)
            Return column
        End Function

        Private Sub BuildShipperNameHeaderStyle(ByVal style As TableItemStyle)
            style.CssClass = "grid-1"
            style.HorizontalAlign = HorizontalAlign.Left
        End Sub

        Private Function BuildShipperNameField() As BoundField
            Dim column As New BoundField()
            column.DataField = "ShipperName"
            column.HeaderText = "Shipper Name"
            BuildShipperNameHeaderStyle(column.HeaderStyle)
            Return column
        End Function

        Private Sub BuildGoodsQtyHeaderStyle(ByVal style As TableItemStyle)
            style.CssClass = "grid-1"
            style.HorizontalAlign = HorizontalAlign.Left
        End Sub

        ''' <summary>
        ''' The quantity is shown as bound, with no format string.
        ''' </summary>
        Private Function BuildGoodsQtyField() As BoundField
            Dim column As New BoundField()
            column.DataField = "GoodsQty"
            column.HeaderText = "Goods Qty"
            BuildGoodsQtyHeaderStyle(column.HeaderStyle)
            Return column
        End Function

        Private Sub BuildGoodsAmountHeaderStyle(ByVal style As TableItemStyle)
            style.CssClass = "grid-1"
            style.HorizontalAlign = HorizontalAlign.Left
        End Sub

        ''' <summary>
        ''' Amount column with a fixed two-decimal display.
        ''' </summary>
        Private Function BuildGoodsAmountField() As BoundField
            Dim column As New BoundField()
            column.DataField = "GoodsAmount"
            column.HeaderText = "Goods Amount"
            ' HtmlEncode False lets DataFormatString act on the raw value, and the formatted text
            ' is then written without HTML encoding. With the format {0:#0.00}, 1234.5 shows as
            ' 1234.50, 7 as 7.00 and 0.5 as 0.50, with no thousands separator.
            column.HtmlEncode = False
            column.DataFormatString = "{0:#0.00}"
            BuildGoodsAmountHeaderStyle(column.HeaderStyle)
            Return column
        End Function

        Private Sub BuildGoodsCurrencyHeaderStyle(ByVal style As TableItemStyle)
            style.CssClass = "grid-1"
            style.HorizontalAlign = HorizontalAlign.Left
        End Sub

        Private Function BuildGoodsCurrencyField() As BoundField
            Dim column As New BoundField()
            column.DataField = "GoodsCurrency"
            column.HeaderText = "Goods Currency"
            BuildGoodsCurrencyHeaderStyle(column.HeaderStyle)
            Return column
        End Function

        Private Sub BuildShippingDocumentNoHeaderStyle(ByVal style As TableItemStyle)
            style.CssClass = "grid-1"
            style.HorizontalAlign = HorizontalAlign.Left
        End Sub

        ''' <summary>
        ''' One column shows the shipping document number field of each record.
        ''' </summary>
        Private Function BuildShippingDocumentNoField() As BoundField
            Dim column As New BoundField()
            column.DataField = "ShippingDocumentNo"
            column.HeaderText = "Shipping DocumentNo"
            BuildShippingDocumentNoHeaderStyle(column.HeaderStyle)
            Return column
        End Function

        ''' <summary>
        ''' Columns appear left to right in Add order, ten in all, with the Select link first.
        ''' </summary>
        Private Sub BuildGridColumns(ByVal columns As DataControlFieldCollection)
            columns.Add(BuildSelectField())
            columns.Add(BuildApplicantNameField())
            columns.Add(BuildApplicantAccountNoField())
            columns.Add(BuildCustomerRefNoField())
            columns.Add(BuildApplicantContactNoField())
            columns.Add(BuildShipperNameField())
            columns.Add(BuildGoodsQtyField())
            columns.Add(BuildGoodsAmountField())
            columns.Add(BuildGoodsCurrencyField())
            columns.Add(BuildShippingDocumentNoField())
        End Sub

        ''' <summary>
        ''' Grid of saved applications in the search view. SkinID picks the GridView skin from the
        ''' theme and is set before ApplyStyleSheetSkin so that call can use it.
        ''' </summary>
        Private Function BuildUxSGApplicationGrid() As GridView
            Dim grid As New GridView()
            uxSGApplicationGrid = grid
            grid.SkinID = "GridView"
            grid.ApplyStyleSheetSkin(Me)
            grid.ID = "uxSGApplicationGrid"
            ' Paging raises PageIndexChanging. When data is bound from code rather than from a
            ' data source control, that event must be handled, or the grid throws when a page link
            ' is clicked.
            grid.AllowPaging = True
            ' Only the columns built in BuildGridColumns are shown, and other fields of the bound
            ' data are ignored.
            grid.AutoGenerateColumns = False
            grid.Width = New Unit(760.0R, UnitType.Pixel)
            BuildGridColumns(grid.Columns)
            Return grid
        End Function

        Private Function BuildUxBack() As Button
            Dim btn As New Button()
            uxBack = btn
            btn.ApplyStyleSheetSkin(Me)
            btn.ID = "uxBack"
            btn.CssClass = "submit"
            btn.Text = "Back"
            btn.Width = New Unit(75.0R, UnitType.Pixel)
            Return btn
        End Function

        ''' <summary>
        ''' Search results view, index 1 of uxSGApplicationMV, holding the grid and the Back button
        ''' in a two-row table.
        ''' </summary>
        Private Function BuildUxSearchView() As View
            Dim searchView As New View()
            uxSearchView = searchView
            searchView.ID = "uxSearchView"
            Dim parser As IParserAccessor = searchView
            parser.AddParsedSubObject(New LiteralControl(vbCrLf &
                "            <table border=""0"" cellpadding=""0"" cellspacing=""0"" width=""100%"">" & vbCrLf &
                "                <tr>" & vbCrLf &
                "                    <td class=""bold"" style=""border:0;"">" & vbCrLf &
                "                        "))
            parser.AddParsedSubObject(BuildUxSGApplicationGrid())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf &
                "                    </td>" & vbCrLf &
                "                </tr>" & vbCrLf &
                "                <tr>" & vbCrLf &
                "                    <td class=""bold"" style=""border:0;"">" & vbCrLf &
                "                        "))
            parser.AddParsedSubObject(BuildUxBack())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf &
                "                    </td>" & vbCrLf &
                "                </tr>" & vbCrLf &
                "            </table>" & vbCrLf &
                "        "))
            Return searchView
        End Function

        ''' <summary>
        ''' Holds the entry and search views. A MultiView shows at most one view, the one at
        ''' ActiveViewIndex, which starts at -1, so neither view renders until server code sets the
        ''' index to 0 for the form or 1 for the search.
        ''' </summary>
        Private Function BuildUxSGApplicationMV() As MultiView
            Dim views As New MultiView()
            uxSGApplicationMV = views
            views.TemplateControl = Me
            views.ID = "uxSGApplicationMV"
            Dim parser As IParserAccessor = views
            ' MultiView accepts only View children from the parser. These whitespace literals are
            ' dropped and any other control type would throw, so the two views get indexes 0 and 1
            ' in the order they are added.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            parser.AddParsedSubObject(BuildUxMainView())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            parser.AddParsedSubObject(BuildUxSearchView())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            Return views
        End Function

        ''' <summary>
        ''' Content of the CPH_HelpDesk area, run when the master page instantiates the template. It
        ''' renders the product radios, then the validation summary, then the MultiView.
        ''' </summary>
        Private Sub BuildContent(ByVal container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(New LiteralControl(vbCrLf &
                "    <div class=""menu-panel"">" & vbCrLf &
                "        <table border=""0"" cellpadding=""0"" cellspacing=""0"" width=""100%"">" & vbCrLf &
                "            <tr>" & vbCrLf &
                "                <td style=""width: 240px;"">" & vbCrLf &
                "                    "))
            ' The product radios sit in one three-cell row inside the menu-panel div.
            parser.AddParsedSubObject(BuildUxLC())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                </td>" & vbCrLf & "                <td>" & vbCrLf & "                    "))
            parser.AddParsedSubObject(BuildUxSG())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                </td>" & vbCrLf & "                <td>" & vbCrLf & "                    "))
            parser.AddParsedSubObject(BuildUxBG())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf &
                "                </td>" & vbCrLf &
                "            </tr>" & vbCrLf &
                "        </table>" & vbCrLf &
                "    </div>" & vbCrLf &
                "    </br>" & vbCrLf &
                "    "))
            ' The summary sits above both views, so its messages show whichever view is active.
            parser.AddParsedSubObject(BuildUxValidationSummary())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            parser.AddParsedSubObject(BuildUxSGApplicationMV())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf))
        End Sub

        ''' <summary>
        ''' Sets page-level options that must be fixed before PreInit ends: the master page, event
        ''' validation and the theme. It is called from FrameworkInitialize, so it runs before any
        ''' page event.
        ''' </summary>
        Private Sub BuildControlTree(ByVal target As sg_sgapplication_aspx)
            target.MasterPageFile = "~/HelpDesk.master"
            target.Title = "Untitled Page"
            ' Mono's RadioButton validates the event even when its group was not posted.
            target.EnableEventValidation = False
            ' Theme can only be set up to PreInit. Its skins are applied to the controls after
            ' they are built and override the values set in the Build functions for the properties
            ' the skins name.
            target.Theme = "bank_theme1"
            ' InitializeCulture runs before any control is created, so an override can set the
            ' thread culture that Convert.ToString later uses in DataBindSelectLink.
            InitializeCulture()
            ' Registers BuildContent as the content for the master's placeholder whose ID is
            ' CPH_HelpDesk. The master calls it while building itself, and an ID the master does
            ' not have raises an error.
            AddContentTemplate("CPH_HelpDesk", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf BuildContent)))
            Dim parser As IParserAccessor = target
            ' A page with a master may hold only content templates and whitespace at its top
            ' level, and this whitespace literal is the only direct child added.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf))
        End Sub

        ''' <summary>
        ''' Entry point the framework calls before any page event. The base call comes first so the
        ''' base setup is in place before the tree is built.
        ''' </summary>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            BuildControlTree(Me)
            ' Registers the shared list from the constructor as file dependencies of this
            ' response, so a change to any listed file invalidates cached output for it.
            AddWrappedFileDependencies(fileDependencies)
            ' Turns on request validation for the form, query string and cookies. Values are
            ' checked lazily on first read, so the Request lookups in DataBindSelectLink throw
            ' HttpRequestValidationException on input that looks like markup.
            Request.ValidateInput()
        End Sub

        ''' <summary>
        ''' Constant the framework uses as this page type's hash, for example when it checks view
        ''' state. Changing it makes view state posted from earlier responses fail that check.
        ''' </summary>
        Public Overrides Function GetTypeHashCode() As Integer
            Return 1570079944
        End Function

        ''' <summary>
        ''' Hands the request to the base Page pipeline, which calls FrameworkInitialize and then
        ''' raises the page events in order.
        ''' </summary>
        Public Overrides Sub ProcessRequest(ByVal context As HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
