Imports System.Web.UI.WebControls
Imports MelleLio.WsHelpDesk.Proxy
Imports System.ServiceModel
Imports Pelravia
Imports Pelravia.UserControls
Imports Pelravia.WebLibrary

''' <summary>
''' Code-behind for a web form that creates, edits, searches and deletes SG applications through the
''' RequestClient service proxy. On the first request, Initialize picks a mode from the sgid query
''' string. With a sgid, LoadSGApplicationDetails fills the form from the service and only Update
''' and Delete are enabled; without one, only Save is enabled and the currency list is bound. Save
''' and Update send the same field list to SaveSGApplication and differ only in the id argument,
''' after which Clear returns the form to new-record mode. A MultiView switches between the form and
''' a search grid whose results are kept in view state for paging, and the LC/SG/BG menu radios
''' redirect between application pages but are disabled while a loaded record or the search view is
''' shown.
''' </summary>
Public Class SG_SGApplication
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' These three menu radios redirect to sibling application pages when changed; EnableMenuRadio
    ''' and DisableMenuRadio toggle all three together.
    ''' </summary>
    Protected WithEvents uxLC As Global.System.Web.UI.WebControls.RadioButton
    Protected WithEvents uxSG As Global.System.Web.UI.WebControls.RadioButton
    Protected WithEvents uxBG As Global.System.Web.UI.WebControls.RadioButton
    Protected WithEvents uxValidationSummary As Global.System.Web.UI.WebControls.ValidationSummary
    ''' <summary>
    ''' The visibility of this label doubles as the edit-mode flag: Initialize and Clear show or
    ''' hide it, and uxBack_Click reads it to decide whether the menu radios stay disabled.
    ''' </summary>
    Protected WithEvents uxlSGApplicationId As Global.System.Web.UI.WebControls.Label
    Protected WithEvents uxSGApplicationNo As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Bound from the session account list in Initialize; its Text, which is the selected value, is
    ''' what Save and Update send as the applicant account number.
    ''' </summary>
    Protected WithEvents uxApplicantAccNo As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents uxApplicantName As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents uxvApplicantName As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents uxApplicantAddress As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents uxvApplicantAddress As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents uxCustomerRefNo As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents uxvCustomerRefNo As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents uxApplicantContactNo As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents uxShipperName As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents uxvShipperName As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents uxShippingCompanyName As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents uxvShippingCompanyName As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents uxConsigneeName As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents uxvConsigneeName As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents uxConsigneeAddress As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents uxvConsigneeAddress As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents uxBillOfLadingNo As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents uxvBillOfLadingNo As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents uxVesselName As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents uxvVesselName As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents uxVoyageFlightNo As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents uxvVoyageFlightNo As Global.System.Web.UI.WebControls.RequiredFieldValidator
    ''' <summary>
    ''' This date picker user control is only read and written through Text, and Clear resets it by
    ''' hand because it is not passed to ResetControls.
    ''' </summary>
    Protected WithEvents uxShipmentDate As Global.ASP.usercontrols_tssipldatepicker_ascx
    Protected WithEvents uxGoodsDescription As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents uxvGoodsDescription As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents uxGoodsQty As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents uxvGoodsQty As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents uxGoodsAmount As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents uxvGoodsAmount As Global.System.Web.UI.WebControls.RequiredFieldValidator
    ''' <summary>
    ''' Text comes from CurrencyCode and the value from CurrencyId, so Save sends the id through
    ''' Text while LoadSGApplicationDetails finds the stored currency by its display text.
    ''' </summary>
    Protected WithEvents uxGoodsCurrency As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents uxvGoodsCurrency As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents uxPlaceOfLoading As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents uxPlaceOfDischarge As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Each shipping-document radio has a paired number box, and the CheckedChanged handlers show
    ''' only the box that belongs to the checked radio.
    ''' </summary>
    Protected WithEvents uxRBIsLetterOfCredit As Global.System.Web.UI.WebControls.RadioButton
    Protected WithEvents uxTXTIsLetterOfCredit As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents uxRBIsCollectionBillNo As Global.System.Web.UI.WebControls.RadioButton
    Protected WithEvents uxTXTIsCollectionBillNo As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents uxRBIsOtherRefNo As Global.System.Web.UI.WebControls.RadioButton
    Protected WithEvents uxTXTIsOtherRefNo As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents uxSave As Global.System.Web.UI.WebControls.Button
    Protected WithEvents uxUpdate As Global.System.Web.UI.WebControls.Button
    Protected WithEvents uxDelete As Global.System.Web.UI.WebControls.Button
    Protected WithEvents uxSearch As Global.System.Web.UI.WebControls.Button
    Protected WithEvents uxCancel As Global.System.Web.UI.WebControls.Button
    Protected WithEvents uxMainView As Global.System.Web.UI.WebControls.View
    Protected WithEvents uxSGApplicationGrid As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents uxBack As Global.System.Web.UI.WebControls.Button
    Protected WithEvents uxSearchView As Global.System.Web.UI.WebControls.View
    ''' <summary>
    ''' Switches between uxMainView, which holds the form, and uxSearchView, which holds the results
    ''' grid.
    ''' </summary>
    Protected WithEvents uxSGApplicationMV As Global.System.Web.UI.WebControls.MultiView

#Region " Page Controls "

    ''' <summary>
    ''' Initialize rethrows its exceptions, so any failure on first load ends here as a message box.
    ''' That includes a missing session account list or a record with no rows.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            Initialize()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

#End Region

#Region " Private Methods "

    Private Sub Initialize()
        Try
            ' All setup runs only on the first request. On postbacks the controls keep their items
            ' and values from view state, so repeating this would overwrite user edits and
            ' reselect the host account.
            If Not IsPostBack Then

                uxSGApplicationMV.SetActiveView(uxMainView)

                MessageBox.AddDeleteConfirmation(uxDelete)

                ' A sgid query value means an existing record is opened for editing; only its
                ' presence, not its content, picks the mode here.
                If Not (Request.QueryString("sgid") Is Nothing) Then
                    LoadSGApplicationDetails()
                    ' In edit mode Save is disabled, so the record can only be changed through
                    ' Update, which sends the sgid as the id.
                    PageHelper.ResetControls(eControlState.Disable, uxSave)

                    PageHelper.ResetControls(eControlState.Enable, uxDelete, uxUpdate)

                    PageHelper.ResetControls(eControlState.Show, uxlSGApplicationId, uxSGApplicationNo)
                    DisableMenuRadio()
                Else

                    PageHelper.ResetControls(eControlState.Disable, uxDelete, uxUpdate)
                    PageHelper.ResetControls(eControlState.Enable, uxSave)

                    PageHelper.ResetControls(eControlState.Hide, uxlSGApplicationId, uxSGApplicationNo)
                    EnableMenuRadio()
                    ' In edit mode BindCurrency is called from LoadSGApplicationDetails instead,
                    ' because the list must be bound before the stored currency is selected.
                    BindCurrency()

                End If
                'Below code is to enable applicant account field as INH Customer
                Dim ds As DataSet = Session("HelpDesk_AccountList")
                ' The session DataSet must hold an "Account" table with an accountid column, and
                ' its first table's first row must carry HostAccountId. A missing session entry or
                ' an empty first table throws here.
                uxApplicantAccNo.DataSource = ds.Tables("Account")
                uxApplicantAccNo.DataBind()
                Dim HostAccountId As Integer = ds.Tables(0).Rows(0)("HostAccountId")
                ' Preselects the account whose id equals HostAccountId; for example, HostAccountId
                ' 7 selects the row whose accountid is 7. This runs after any record load, so in
                ' edit mode the host account is what ends up selected.
                For Each dr As DataRow In ds.Tables("Account").Rows
                    If CInt(dr("accountid")) = HostAccountId Then
                        If ds.Tables.Count > 0 Then
                            uxApplicantAccNo.SelectedValue = dr("accountid")
                        End If
                    End If
                Next


            End If

        Catch ex As Exception
            Throw ex
        End Try

    End Sub


    ''' <summary>
    ''' Each of the three handlers acts only when its radio becomes checked. An unchecked event
    ''' changes nothing and leaves visibility to the handler of the newly checked radio.
    ''' </summary>
    Protected Sub uxRBIsCollectionBillNo_CheckedChanged(sender As Object, e As EventArgs) Handles uxRBIsCollectionBillNo.CheckedChanged
        Try
            If uxRBIsCollectionBillNo.Checked = True Then
                uxTXTIsCollectionBillNo.Visible = True
                uxTXTIsLetterOfCredit.Visible = False
                uxTXTIsOtherRefNo.Visible = False
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Protected Sub uxRBIsLetterOfCredit_CheckedChanged(sender As Object, e As EventArgs) Handles uxRBIsLetterOfCredit.CheckedChanged
        Try
            If uxRBIsLetterOfCredit.Checked = True Then
                uxTXTIsCollectionBillNo.Visible = False
                uxTXTIsLetterOfCredit.Visible = True
                uxTXTIsOtherRefNo.Visible = False
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Protected Sub uxRBIsOtherRefNo_CheckedChanged(sender As Object, e As EventArgs) Handles uxRBIsOtherRefNo.CheckedChanged
        Try
            If uxRBIsOtherRefNo.Checked = True Then
                uxTXTIsCollectionBillNo.Visible = False
                uxTXTIsLetterOfCredit.Visible = False
                uxTXTIsOtherRefNo.Visible = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Binds only when the service returns at least one table with rows; otherwise the list keeps
    ''' the items it already has. The client is closed in Finally, so the channel is released even
    ''' when the call fails, and failures are shown rather than thrown.
    ''' </summary>
    Private Sub BindCurrency()
        Dim client As New RequestClient
        Try
            uxGoodsCurrency.DataSource = Nothing
            Dim ds As DataSet = client.BindCurrency()

            If ds.Tables.Count > 0 Then
                If ds.Tables(0).Rows.Count > 0 Then
                    uxGoodsCurrency.DataSource = ds.Tables(0)
                    uxGoodsCurrency.DataTextField = "CurrencyCode"
                    uxGoodsCurrency.DataValueField = "CurrencyId"
                    uxGoodsCurrency.DataBind()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            client.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Creates a record by passing 0 as the id to SaveSGApplication. The returned id picks the
    ''' message: 0 shows "saved" and any other value shows "updated".
    ''' </summary>
    Protected Sub uxSave_Click(sender As Object, e As EventArgs) Handles uxSave.Click
        Try
            Dim client As RequestClient
            Dim SGId As Integer = New Integer
            ' At least one of the three document-type radios must be checked before anything is
            ' sent.
            If uxRBIsCollectionBillNo.Checked = False And uxRBIsLetterOfCredit.Checked = False And uxRBIsOtherRefNo.Checked = False Then
                MessageBox.Show("Select Shipping Document", MessageBox.eMessageType.Information)
                Exit Sub
            End If
            ' This check passes when any one of the three number boxes has text, whichever radio
            ' is checked, and all three boxes are sent to the service.
            If uxTXTIsCollectionBillNo.Text = String.Empty And uxTXTIsLetterOfCredit.Text = String.Empty And uxTXTIsOtherRefNo.Text = String.Empty Then
                MessageBox.Show("Enter Shipping Document No", MessageBox.eMessageType.Information)
                Exit Sub
            End If

            client = New RequestClient()
            ' The argument order must match the proxy signature exactly. The account comes from
            ' the session and the user and organisation element from Bank.SessionHelper, while the
            ' quantity, amount and date are passed as raw text with no conversion here.
            SGId = client.SaveSGApplication(Session("HelpDesk_AccountId"), 0, uxRBIsCollectionBillNo.Checked, uxRBIsLetterOfCredit.Checked, uxRBIsOtherRefNo.Checked, _
                                            uxApplicantName.Text, uxApplicantAddress.Text, uxApplicantAccNo.Text, uxCustomerRefNo.Text, uxApplicantContactNo.Text, _
                                            uxShipperName.Text, uxConsigneeName.Text, uxConsigneeAddress.Text, uxBillOfLadingNo.Text, uxVesselName.Text, uxVoyageFlightNo.Text, uxShipmentDate.Text, uxShippingCompanyName.Text, uxGoodsDescription.Text, _
                                            uxGoodsQty.Text, uxGoodsAmount.Text, uxGoodsCurrency.Text, uxPlaceOfLoading.Text, uxPlaceOfDischarge.Text, uxTXTIsCollectionBillNo.Text, uxTXTIsLetterOfCredit.Text, uxTXTIsOtherRefNo.Text, _
                                            Bank.SessionHelper.User.UserId, Bank.SessionHelper.SelectedAccountOrgElementId)
            ' Close is reached only when the call succeeds; an exception from SaveSGApplication
            ' goes straight to the catch.
            client.Close()

            If (SGId = 0) Then
                MessageBox.Show("Record saved successfully.")
            Else
                MessageBox.Show("Record updated successfully.")
            End If
            ' After a successful save, the form returns to new-record mode.
            Clear()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Works like Save but passes the sgid from the query string as the id, so the service updates
    ''' that record. Without a sgid the click does nothing.
    ''' </summary>
    Protected Sub uxUpdate_Click(sender As Object, e As EventArgs) Handles uxUpdate.Click
        Try
            Dim client As RequestClient
            Dim _SGId As Integer = New Integer
            If Not (Request.QueryString("sgid") Is Nothing) Then
                If uxRBIsCollectionBillNo.Checked = False And uxRBIsLetterOfCredit.Checked = False And uxRBIsOtherRefNo.Checked = False Then
                    MessageBox.Show("Select Shipping Document", MessageBox.eMessageType.Information)
                    Exit Sub
                End If
                If uxTXTIsCollectionBillNo.Text = String.Empty And uxTXTIsLetterOfCredit.Text = String.Empty And uxTXTIsOtherRefNo.Text = String.Empty Then
                    MessageBox.Show("Enter Shipping Document No", MessageBox.eMessageType.Information)
                    Exit Sub
                End If

                client = New RequestClient()
                ' The query-string value is converted implicitly to the id parameter, so a
                ' non-numeric sgid throws and is reported by the catch.
                _SGId = client.SaveSGApplication(Session("HelpDesk_AccountId"), Request.QueryString("sgid"), uxRBIsCollectionBillNo.Checked, uxRBIsLetterOfCredit.Checked, uxRBIsOtherRefNo.Checked, _
                                                uxApplicantName.Text, uxApplicantAddress.Text, uxApplicantAccNo.Text, uxCustomerRefNo.Text, uxApplicantContactNo.Text, _
                                                uxShipperName.Text, uxConsigneeName.Text, uxConsigneeAddress.Text, uxBillOfLadingNo.Text, uxVesselName.Text, uxVoyageFlightNo.Text, uxShipmentDate.Text, uxShippingCompanyName.Text, uxGoodsDescription.Text, _
                                                uxGoodsQty.Text, uxGoodsAmount.Text, uxGoodsCurrency.Text, uxPlaceOfLoading.Text, uxPlaceOfDischarge.Text, uxTXTIsCollectionBillNo.Text, uxTXTIsLetterOfCredit.Text, uxTXTIsOtherRefNo.Text, _
                                                Bank.SessionHelper.User.UserId, Bank.SessionHelper.SelectedAccountOrgElementId)
                client.Close()

                If (_SGId = 0) Then
                    MessageBox.Show("Record saved successfully.")
                Else
                    MessageBox.Show("Record updated successfully.")
                End If
                ' Clear switches the form to new-record mode. The sgid stays in the URL, but
                ' Initialize does nothing on postbacks, so the page stays in that mode until it is
                ' requested afresh.
                Clear()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' The search view is activated and the menu radios disabled before the service call, so they
    ''' stay that way even when the call fails or returns nothing.
    ''' </summary>
    Protected Sub uxSearch_Click(sender As Object, e As EventArgs) Handles uxSearch.Click
        uxSGApplicationMV.SetActiveView(uxSearchView)
        DisableMenuRadio()
        Dim ds As DataSet
        Try
            Dim client As RequestClient = New RequestClient()
            ' Lists applications for the session account and the selected organisation element; no
            ' filter values from the form are sent.
            ds = client.SearchSGApplication(Session("helpdesk_AccountId"), Bank.SessionHelper.SelectedAccountOrgElementId)
            client.Close()
            If ds IsNot Nothing Then
                ' This assumes the result has at least one table. With rows, the DataSet is bound
                ' and kept for paging; with none, only a message is shown and the grid keeps any
                ' earlier binding.
                If ds.Tables(0).Rows.Count > 0 Then
                    uxSGApplicationGrid.DataSource = ds
                    uxSGApplicationGrid.DataBind()
                    ' The DataSet is serialized into the page's view state so paging can rebind
                    ' without another service call; a later search with rows overwrites it under
                    ' the same key.
                    Me.ViewState.Add("SearchSGDataTable", ds)
                Else
                    MessageBox.Show("Record does not exists.")
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Fills every form field from the first row returned for the sgid and the current organisation
    ''' element. It is called only from Initialize on first load.
    ''' </summary>
    Private Sub LoadSGApplicationDetails()
        Dim _ds As New DataSet
        Try
            If Not (Request.QueryString("sgid") Is Nothing) Then
                Dim client As RequestClient = New RequestClient()
                _ds = client.LoadSGApplication(Request.QueryString("sgid"), Bank.SessionHelper.SelectedAccountOrgElementId)
                client.Close()
                ' Only Nothing is checked here; an empty first table makes Rows(0) throw, and the
                ' exception is rethrown up to Page_Load.
                If _ds IsNot Nothing Then
                    Dim dt As DataTable = _ds.Tables(0)

                    ' The currency list must be bound before the stored currency can be selected
                    ' further down.
                    BindCurrency()
                    ' Every field follows one pattern. ToString turns DBNull into an empty string,
                    ' so null or empty columns set the box to empty, and only real values are
                    ' assigned, converted implicitly to text.
                    If Not String.IsNullOrEmpty(dt.Rows(0).Item("ApplicantName").ToString()) Then
                        uxApplicantName.Text = dt.Rows(0).Item("ApplicantName")
                    Else
                        uxApplicantName.Text = String.Empty
                    End If
                    If Not String.IsNullOrEmpty(dt.Rows(0).Item("ApplicantAddress").ToString()) Then
                        uxApplicantAddress.Text = dt.Rows(0).Item("ApplicantAddress")
                    Else
                        uxApplicantAddress.Text = String.Empty
                    End If
                    If Not String.IsNullOrEmpty(dt.Rows(0).Item("ApplicantAccountNo").ToString()) Then
                        uxApplicantAccNo.Text = dt.Rows(0).Item("ApplicantAccountNo")
                    Else
                        uxApplicantAccNo.Text = String.Empty
                    End If
                    If Not String.IsNullOrEmpty(dt.Rows(0).Item("CustomerRefNo").ToString()) Then
                        uxCustomerRefNo.Text = dt.Rows(0).Item("CustomerRefNo")
                    Else
                        uxCustomerRefNo.Text = String.Empty
                    End If
                    If Not String.IsNullOrEmpty(dt.Rows(0).Item("ApplicantContactNo").ToString()) Then
                        uxApplicantContactNo.Text = dt.Rows(0).Item("ApplicantContactNo")
                    Else
                        uxApplicantContactNo.Text = String.Empty
                    End If
                    If Not String.IsNullOrEmpty(dt.Rows(0).Item("ShipperName").ToString()) Then
                        uxShipperName.Text = dt.Rows(0).Item("ShipperName")
                    Else
                        uxShipperName.Text = String.Empty
                    End If
                    If Not String.IsNullOrEmpty(dt.Rows(0).Item("ConsigneeName").ToString()) Then
                        uxConsigneeName.Text = dt.Rows(0).Item("ConsigneeName")
                    Else
                        uxConsigneeName.Text = String.Empty
                    End If
                    If Not String.IsNullOrEmpty(dt.Rows(0).Item("ConsigneeAddress").ToString()) Then
                        uxConsigneeAddress.Text = dt.Rows(0).Item("ConsigneeAddress")
                    Else
                        uxConsigneeAddress.Text = String.Empty
                    End If
                    If Not String.IsNullOrEmpty(dt.Rows(0).Item("BillOfLadingNo").ToString()) Then
                        uxBillOfLadingNo.Text = dt.Rows(0).Item("BillOfLadingNo")
                    Else
                        uxBillOfLadingNo.Text = String.Empty
                    End If
                    If Not String.IsNullOrEmpty(dt.Rows(0).Item("VesselName").ToString()) Then
                        uxVesselName.Text = dt.Rows(0).Item("VesselName")
                    Else
                        uxVesselName.Text = String.Empty
                    End If
                    If Not String.IsNullOrEmpty(dt.Rows(0).Item("VoyageFlightNo").ToString()) Then
                        uxVoyageFlightNo.Text = dt.Rows(0).Item("VoyageFlightNo")
                    Else
                        uxVoyageFlightNo.Text = String.Empty
                    End If
                    If Not String.IsNullOrEmpty(dt.Rows(0).Item("ShipmentDate").ToString()) Then
                        uxShipmentDate.Text = dt.Rows(0).Item("ShipmentDate")
                    Else
                        uxShipmentDate.Text = String.Empty
                    End If
                    If Not String.IsNullOrEmpty(dt.Rows(0).Item("ShippingCompanyName").ToString()) Then
                        uxShippingCompanyName.Text = dt.Rows(0).Item("ShippingCompanyName")
                    Else
                        uxShippingCompanyName.Text = String.Empty
                    End If
                    If Not String.IsNullOrEmpty(dt.Rows(0).Item("GoodsDescription").ToString()) Then
                        uxGoodsDescription.Text = dt.Rows(0).Item("GoodsDescription")
                    Else
                        uxGoodsDescription.Text = String.Empty
                    End If
                    If Not String.IsNullOrEmpty(dt.Rows(0).Item("GoodsQty").ToString()) Then
                        uxGoodsQty.Text = dt.Rows(0).Item("GoodsQty")
                    Else
                        uxGoodsQty.Text = String.Empty
                    End If

                    If Not String.IsNullOrEmpty(dt.Rows(0).Item("GoodsAmount").ToString()) Then
                        ' Formatting example: 1234.5 becomes "1234.50" and 0.5 becomes ".50". The
                        ' optional integer digits print nothing for zero, while the final 0 forces
                        ' two decimals.
                        uxGoodsAmount.Text = Convert.ToDouble(dt.Rows(0).Item("GoodsAmount")).ToString("##.#0")
                    Else
                        uxGoodsAmount.Text = String.Empty
                    End If

                    If Not String.IsNullOrEmpty(dt.Rows(0).Item("GoodsCurrency").ToString()) Then
                        ' Matches by display text, which is CurrencyCode. When no code matches,
                        ' FindByText returns Nothing, IndexOf gives -1 and the selection is
                        ' cleared.
                        uxGoodsCurrency.SelectedIndex = uxGoodsCurrency.Items.IndexOf(uxGoodsCurrency.Items.FindByText(dt.Rows(0).Item("GoodsCurrency").ToString()))
                    Else
                        ' Index 0 assumes BindCurrency loaded at least one item.
                        uxGoodsCurrency.SelectedIndex = 0
                    End If
                    If Not String.IsNullOrEmpty(dt.Rows(0).Item("PlaceOfLoading").ToString()) Then
                        uxPlaceOfLoading.Text = dt.Rows(0).Item("PlaceOfLoading")
                    Else
                        uxPlaceOfLoading.Text = String.Empty
                    End If
                    If Not String.IsNullOrEmpty(dt.Rows(0).Item("PlaceOfDischarge").ToString()) Then
                        uxPlaceOfDischarge.Text = dt.Rows(0).Item("PlaceOfDischarge")
                    Else
                        uxPlaceOfDischarge.Text = String.Empty
                    End If
                    ' A Boolean column renders as "True"; DBNull or False leaves the radio
                    ' unchecked. The three flags are tested independently, and the single
                    ' ShippingDocumentNo column fills the box of every flag that is set.
                    If dt.Rows(0).Item("IsLetterOfCredit").ToString() = "True" Then
                        uxRBIsLetterOfCredit.Checked = True
                        uxTXTIsLetterOfCredit.Visible = True
                        If Not String.IsNullOrEmpty(dt.Rows(0).Item("ShippingDocumentNo").ToString()) Then
                            uxTXTIsLetterOfCredit.Text = dt.Rows(0).Item("ShippingDocumentNo")
                        Else
                            uxTXTIsLetterOfCredit.Text = String.Empty
                        End If
                    End If
                    If dt.Rows(0).Item("IsCollectionBillNo").ToString() = "True" Then
                        uxRBIsCollectionBillNo.Checked = True
                        uxTXTIsCollectionBillNo.Visible = True
                        If Not String.IsNullOrEmpty(dt.Rows(0).Item("ShippingDocumentNo").ToString()) Then
                            uxTXTIsCollectionBillNo.Text = dt.Rows(0).Item("ShippingDocumentNo")
                        Else
                            uxTXTIsCollectionBillNo.Text = String.Empty
                        End If
                    End If
                    If dt.Rows(0).Item("IsOtherRefNo").ToString() = "True" Then
                        uxRBIsOtherRefNo.Checked = True
                        uxTXTIsOtherRefNo.Visible = True
                        If Not String.IsNullOrEmpty(dt.Rows(0).Item("ShippingDocumentNo").ToString()) Then
                            uxTXTIsOtherRefNo.Text = dt.Rows(0).Item("ShippingDocumentNo")
                        Else
                            uxTXTIsOtherRefNo.Text = String.Empty
                        End If
                    End If

                    ' Label text is not encoded on output, so the sgid is HTML-encoded before
                    ' display. Request("sgid") also searches form, cookie and server variables,
                    ' not only the query string.
                    uxSGApplicationNo.Text = Server.HtmlEncode(Request("sgid"))
                    dt = Nothing
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Deletes the record named by sgid for the current organisation element, then shows the
    ''' message and resets the form to new-record mode. The confirmation prompt was attached to the
    ''' button in Initialize.
    ''' </summary>
    Protected Sub uxDelete_Click(sender As Object, e As EventArgs) Handles uxDelete.Click
        Try
            If Not (Request.QueryString("sgid") Is Nothing) Then
                Dim Client As RequestClient = New RequestClient()
                Client.DeleteSGApplication(Request.QueryString("sgid"), Bank.SessionHelper.SelectedAccountOrgElementId)
                Client.Close()

            End If
            MessageBox.Show("Record deleted successfully.")
            Clear()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Puts the form in the same state as a first load without sgid: text boxes emptied, radios
    ''' unchecked and number boxes hidden, the first currency selected, only Save enabled, the id
    ''' labels hidden and the menu radios enabled. The currency list is not rebound.
    ''' </summary>
    Private Sub Clear()
        Try
            PageHelper.ResetControls(eControlState.Clear, uxApplicantAddress, uxApplicantContactNo, uxApplicantName, uxBillOfLadingNo, uxConsigneeAddress,
                          uxConsigneeName, uxCustomerRefNo, uxGoodsAmount, uxGoodsDescription, uxGoodsQty, uxPlaceOfDischarge,
                          uxPlaceOfLoading, uxShipperName, uxShippingCompanyName, uxVesselName, uxVoyageFlightNo, uxTXTIsCollectionBillNo, uxTXTIsLetterOfCredit, uxTXTIsOtherRefNo)
            uxRBIsCollectionBillNo.Checked = False
            uxRBIsLetterOfCredit.Checked = False
            uxRBIsOtherRefNo.Checked = False
            uxTXTIsCollectionBillNo.Visible = False
            uxTXTIsLetterOfCredit.Visible = False
            uxTXTIsOtherRefNo.Visible = False
            ' This relies on the currency list still holding its items from view state.
            uxGoodsCurrency.SelectedIndex = 0
            uxShipmentDate.Text = String.Empty
            PageHelper.ResetControls(eControlState.Disable, uxDelete, uxUpdate)
            PageHelper.ResetControls(eControlState.Enable, uxSave)
            PageHelper.ResetControls(eControlState.Hide, uxlSGApplicationId, uxSGApplicationNo)
            EnableMenuRadio()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Protected Sub uxCancel_Click(sender As Object, e As EventArgs) Handles uxCancel.Click
        Try
            Clear()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns to the form. A visible id label means a record is loaded, so the menu radios stay
    ''' disabled, matching what Initialize did in edit mode.
    ''' </summary>
    Protected Sub uxBack_Click(sender As Object, e As EventArgs) Handles uxBack.Click
        Try
            uxSGApplicationMV.SetActiveView(uxMainView)
            If uxlSGApplicationId.Visible Then
                DisableMenuRadio()
            Else
                EnableMenuRadio()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Leaving through the menu is a plain redirect, so form content is not saved. Redirect(url)
    ''' ends the response, so nothing after it runs for this postback.
    ''' </summary>
    Protected Sub uxLC_CheckedChanged(sender As Object, e As EventArgs) Handles uxLC.CheckedChanged
        Response.Redirect("~/LCApplication.aspx?Isimport=1")
    End Sub
    Protected Sub uxSG_CheckedChanged(sender As Object, e As EventArgs) Handles uxSG.CheckedChanged
        ' Redirecting to this same page without a sgid opens a blank new application.
        Response.Redirect("~/SG/SGApplication.aspx?")
    End Sub
    Protected Sub uxBG_CheckedChanged(sender As Object, e As EventArgs) Handles uxBG.CheckedChanged
        Response.Redirect("~/BG/BGApplication.aspx?")
    End Sub

    Protected Sub EnableMenuRadio()
        uxLC.Enabled = True
        uxSG.Enabled = True
        uxBG.Enabled = True
    End Sub
    Protected Sub DisableMenuRadio()
        uxLC.Enabled = False
        uxSG.Enabled = False
        uxBG.Enabled = False
    End Sub

    ''' <summary>
    ''' Rebinds the new page from the DataSet that uxSearch_Click stored in view state, instead of
    ''' calling the service again.
    ''' </summary>
    Protected Sub uxSGApplicationGrid_PageIndexChanging(sender As Object, e As GridViewPageEventArgs) Handles uxSGApplicationGrid.PageIndexChanging
        uxSGApplicationGrid.PageIndex = e.NewPageIndex
        uxSGApplicationGrid.DataSource = Me.ViewState("SearchSGDataTable")
        uxSGApplicationGrid.DataBind()
    End Sub
#End Region


End Class
