<%@ Page Theme="bank_theme1" MasterPageFile="~/HelpDesk.master" Language="VB" AutoEventWireup="false" CodeBehind="SGApplication.aspx.vb" Inherits="SG_SGApplication" Title="Untitled Page" %>

<%@ Register Src="~/UserControls/PelraviaDatePicker.ascx" TagName="Calendar" TagPrefix="user" %>
<asp:Content ID="Content1" ContentPlaceHolderID="CPH_HelpDesk" runat="Server">
    <div class="menu-panel">
        <table border="0" cellpadding="0" cellspacing="0" width="100%">
            <tr>
                <td style="width: 240px;">
                    <asp:RadioButton runat="server" ID="uxLC" AutoPostBack="true" GroupName="Product"
                        Text="Letter Of Credit" Font-Bold="true" />
                </td>
                <td>
                    <asp:RadioButton runat="server" ID="uxSG" AutoPostBack="true" GroupName="Product"
                        Font-Bold="true" Text="Shipping Guarantee" Checked="true" />
                </td>
                <td>
                    <asp:RadioButton runat="server" ID="uxBG" AutoPostBack="true" GroupName="Product"
                        Font-Bold="true" Text="Bank Guarantee" />
                </td>
            </tr>
        </table>
    </div>
    </br>
    <asp:ValidationSummary ID="uxValidationSummary" runat="server" ForeColor="Red" Font-Bold="true"
        Font-Size="Medium" DisplayMode="List" />
    <asp:MultiView ID="uxSGApplicationMV" runat="server">
        <asp:View ID="uxMainView" runat="server">
            <table border="0" cellpadding="0" cellspacing="0" width="100%">
                <tr class="bg2">
                    <td class="bold" style="width: 290px; border:0">
                        <asp:Label ID="uxlSGApplicationId" runat="server" Text="Shipping Guarantee Application Number :"
                            Font-Bold="true" />
                    </td>
                    <td class="bold" style=" border:0;">
                        <asp:Label ID="uxSGApplicationNo" runat="server" Font-Bold="true" />
                    </td>
                </tr>
                <tr class="bg2">
                    <td class="bold" style="width: 290px; border:0">
                        Applicant Account No
                    </td>
                    <td style=" border:0;">
                        <asp:DropDownList ID="uxApplicantAccNo" runat="server" AutoPostBack="True" CssClass="input"
                            DataTextField="AccountNumberWithHead" DataValueField="AccountId" Width="250" AppendDataBoundItems="true">
                            <asp:ListItem Value="0" Text="Select" />
                        </asp:DropDownList>
                    </td>
                </tr>
                <tr class="bg1">
                    <td class="bold" style="border:0;">
                        Applicant Name
                    </td>
                    <td style=" border:0;">
                        <asp:TextBox ID="uxApplicantName" runat="server" CssClass="input" Width="500" />
                        <asp:RequiredFieldValidator ID="uxvApplicantName" runat="server" ControlToValidate="uxApplicantName"
                            ErrorMessage="Enter Applicant Name" Display="None" />
                    </td>
                </tr>
                <tr class="bg2">
                    <td class="bold" style="vertical-align: top; border:0;">
                        Applicant Address
                    </td>
                    <td style=" border:0;">
                        <asp:TextBox ID="uxApplicantAddress" runat="server" CssClass="input" Width="500"
                            TextMode="MultiLine" />
                        <asp:RequiredFieldValidator ID="uxvApplicantAddress" runat="server" ControlToValidate="uxApplicantAddress"
                            ErrorMessage="Enter Applicant Address" Display="None" />
                    </td>
                </tr>
                <tr class="bg1">
                    <td class="bold" style="width: 290px; border:0;">
                        Customer Ref No
                    </td>
                    <td style="border:0;">
                        <asp:TextBox ID="uxCustomerRefNo" runat="server" CssClass="input" Width="170" />
                        <asp:RequiredFieldValidator ID="uxvCustomerRefNo" runat="server" ControlToValidate="uxCustomerRefNo"
                            ErrorMessage="Enter Customer Reference No" Display="None" />
                    </td>
                </tr>
                <tr class="bg2">
                    <td class="bold" style="width: 290px; border:0;">
                        Applicant ContactNo
                    </td>
                    <td style="border:0;">
                        <asp:TextBox ID="uxApplicantContactNo" runat="server" CssClass="input" Width="170" />
                    </td>
                </tr>
                <tr class="bg1">
                    <td class="bold" style="border:0;">
                        Shipper Name
                    </td>
                    <td style="border:0;">
                        <asp:TextBox ID="uxShipperName" runat="server" CssClass="input" Width="170" />
                        <asp:RequiredFieldValidator ID="uxvShipperName" runat="server" ControlToValidate="uxShipperName"
                            ErrorMessage="Enter Shipper Name" Display="None" />
                    </td>
                </tr>
                <tr class="bg2">
                    <td class="bold" style="border:0;">
                        Shipping Company Name
                    </td>
                    <td style="border:0;">
                        <asp:TextBox ID="uxShippingCompanyName" runat="server" CssClass="input" Width="170" />
                        <asp:RequiredFieldValidator ID="uxvShippingCompanyName" runat="server" ControlToValidate="uxShippingCompanyName"
                            ErrorMessage="Enter Shipping Company Name" Display="None" />
                    </td>
                </tr>
                <tr class="bg1">
                    <td class="bold" style="border:0;">
                        Consignee Name
                    </td>
                    <td style="border:0;">
                        <asp:TextBox ID="uxConsigneeName" runat="server" CssClass="input" Width="170" />
                        <asp:RequiredFieldValidator ID="uxvConsigneeName" runat="server" ControlToValidate="uxConsigneeName"
                            ErrorMessage="Enter Consignee Name" Display="None" />
                    </td>
                </tr>
                <tr class="bg2">
                    <td class="bold" style="border:0;">
                        Consignee Address
                    </td>
                    <td style="border:0;">
                        <asp:TextBox ID="uxConsigneeAddress" runat="server" CssClass="input" TextMode="MultiLine"
                            Width="170" />
                        <asp:RequiredFieldValidator ID="uxvConsigneeAddress" runat="server" ControlToValidate="uxConsigneeAddress"
                            ErrorMessage="Enter Consignee Address" Display="None" />
                    </td>
                </tr>
                <tr class="bg1">
                    <td class="bold" style="border:0;">
                        Bill Of Lading No
                    </td>
                    <td style="border:0;">
                        <asp:TextBox ID="uxBillOfLadingNo" runat="server" CssClass="input" Width="170" />
                        <asp:RequiredFieldValidator ID="uxvBillOfLadingNo" runat="server" ControlToValidate="uxBillOfLadingNo"
                            ErrorMessage="Enter Bill Of Lading No" Display="None" />
                    </td>
                </tr>
                <tr class="bg2">
                    <td class="bold" style="border:0;">
                        Vessel Name
                    </td>
                    <td style="border:0;">
                        <asp:TextBox ID="uxVesselName" runat="server" CssClass="input" Width="170" />
                        <asp:RequiredFieldValidator ID="uxvVesselName" runat="server" ControlToValidate="uxVesselName"
                            ErrorMessage="Enter Vessel Name" Display="None" />
                    </td>
                </tr>
                <tr class="bg1">
                    <td class="bold" style="border:0;">
                        Voyage Flight No
                    </td>
                    <td style="border:0;">
                        <asp:TextBox ID="uxVoyageFlightNo" runat="server" CssClass="input" Width="170" />
                        <asp:RequiredFieldValidator ID="uxvVoyageFlightNo" runat="server" ControlToValidate="uxVoyageFlightNo"
                            ErrorMessage="Enter Voyage Flight No" Display="None" />
                    </td>
                </tr>
                <tr class="bg2">
                    <td class="bold" style="border:0;">
                        Shipment Date
                    </td>
                    <td style="border:0;">
                        <user:calendar runat="server" id="uxShipmentDate" RequiredField="True" ErrorMessage="Select Shipping Date" />
                    </td>
                </tr>
                <tr class="bg1">
                    <td class="bold" style="vertical-align: top; border:0;">
                        Goods Description
                    </td>
                    <td style="border:0;">
                        <asp:TextBox ID="uxGoodsDescription" runat="server" CssClass="input" Width="500"
                            TextMode="MultiLine" />
                        <asp:RequiredFieldValidator ID="uxvGoodsDescription" runat="server" ControlToValidate="uxGoodsDescription"
                            ErrorMessage="Enter Goods Description" Display="None" />
                    </td>
                </tr>
                <tr class="bg1">
                    <td class="bold" style="border:0;">
                        Goods Qty
                    </td>
                    <td style="border:0;">
                        <asp:TextBox ID="uxGoodsQty" runat="server" CssClass="input" Width="170" onKeyPress="return MaskMoney(event);" />
                        <asp:RequiredFieldValidator ID="uxvGoodsQty" runat="server" ControlToValidate="uxGoodsQty"
                            ErrorMessage="Enter Goods Quantity" Display="None" />
                    </td>
                </tr>
                <tr class="bg2">
                    <td class="bold" style="border:0;">
                        Goods Amount
                    </td>
                    <td style="border:0;">
                        <asp:TextBox ID="uxGoodsAmount" runat="server" CssClass="input" onKeyPress="return MaskMoney(event);"
                            Width="170" />
                        <asp:RequiredFieldValidator ID="uxvGoodsAmount" runat="server" ControlToValidate="uxGoodsAmount"
                            ErrorMessage="Enter Goods Amount" Display="None" />
                    </td>
                </tr>
                <tr class="bg1">
                    <td class="bold" style="border:0;">
                        Goods Currency
                    </td>
                    <td style="border:0;">
                        <asp:DropDownList ID="uxGoodsCurrency" runat="server" CssClass="input" Width="170"
                            AppendDataBoundItems="true">
                            <asp:ListItem Value="0" Text="Select" />
                        </asp:DropDownList>
                        <asp:RequiredFieldValidator ID="uxvGoodsCurrency" runat="server" ControlToValidate="uxGoodsCurrency"
                            ErrorMessage="Select Goods Currency" Display="None" InitialValue="0" />
                    </td>
                </tr>
                <tr class="bg2">
                    <td class="bold" style="border:0;">
                        Place Of Loading
                    </td>
                    <td style="border:0;">
                        <asp:TextBox ID="uxPlaceOfLoading" runat="server" CssClass="input" Width="170" />
                    </td>
                </tr>
                <tr class="bg1">
                    <td class="bold" style="border:0;">
                        Place Of Discharge
                    </td>
                    <td style="border:0;">
                        <asp:TextBox ID="uxPlaceOfDischarge" runat="server" CssClass="input" Width="170" />
                    </td>
                </tr>
                <tr class="bg2">
                    <td class="bold" style="border:0;">
                        <asp:RadioButton ID="uxRBIsLetterOfCredit" runat="server" AutoPostBack="True" GroupName="ShippingDocument"
                            Text="Is Letter Of Credit" />
                    </td>
                    <td class="bold" style="border:0;">
                        <asp:TextBox ID="uxTXTIsLetterOfCredit" runat="server" Visible="false" />
                    </td>
                </tr>
                <tr class="bg2">
                    <td class="bold" style="border:0;">
                        <asp:RadioButton ID="uxRBIsCollectionBillNo" runat="server" AutoPostBack="True" GroupName="ShippingDocument"
                            Text="Is Collection Bill No" />
                    </td>
                    <td class="bold" style="border:0;">
                        <asp:TextBox ID="uxTXTIsCollectionBillNo" runat="server" Visible="false" />
                    </td>
                </tr>
                <tr class="bg1">
                    <td class="bold" style="border:0;">
                        <asp:RadioButton ID="uxRBIsOtherRefNo" runat="server" AutoPostBack="True" GroupName="ShippingDocument"
                            Text="Is Other Reference No" />
                    </td>
                    <td class="bold" style="border:0;">
                        <asp:TextBox ID="uxTXTIsOtherRefNo" runat="server" Visible="false" />
                    </td>
                </tr>
                <tr class="bg2">
                    <td class="bold" colspan="2" style="border:0;">
                        <asp:Button ID="uxSave" runat="server" Width="75" Text="Save" CssClass="submit" />
                        <asp:Button ID="uxUpdate" runat="server" Width="75" Text="Update" CssClass="submit" />
                        <asp:Button ID="uxDelete" runat="server" Width="75" Text="Delete" CssClass="submit"
                            CausesValidation="False" />
                        <asp:Button ID="uxSearch" runat="server" Width="75" Text="Search" CssClass="submit"
                            CausesValidation="False" />
                        <asp:Button ID="uxCancel" runat="server" Width="75" Text="Cancel" CssClass="submit"
                            CausesValidation="False" />
                    </td>
                </tr>
            </table>
        </asp:View>
        <asp:View ID="uxSearchView" runat="server">
            <table border="0" cellpadding="0" cellspacing="0" width="100%">
                <tr>
                    <td class="bold" style="border:0;">
                        <asp:GridView ID="uxSGApplicationGrid" runat="server" Width="760" AllowPaging="True"
                            AutoGenerateColumns="False" SkinID="GridView">
                            <Columns>
                                <asp:TemplateField HeaderText="Select">
                                    <ItemStyle Width="40" />
                                    <ItemTemplate>
                                        <a href='SGApplication.aspx?openmode=select&sgid=<%#Convert.ToString(Eval("SGApplicationId"), System.Globalization.CultureInfo.CurrentCulture)%>&Source=<%#HttpUtility.UrlEncode(Convert.ToString(Request("Source"), System.Globalization.CultureInfo.CurrentCulture))%>&MenuCaption=<%#HttpUtility.UrlEncode(Convert.ToString(Request("MenuCaption"), System.Globalization.CultureInfo.CurrentCulture))%>'>
                                            <img src="../App_Themes/bank_theme1/Images/grid_select.gif" />
                                            
                                        </a>
                                    </ItemTemplate>
                                    <HeaderStyle CssClass="grid-1" HorizontalAlign="Center" />
                                </asp:TemplateField>
                                <asp:BoundField HeaderText="Applicant Name" DataField="ApplicantName">
                                    <HeaderStyle CssClass="grid-1" HorizontalAlign="Left" />
                                </asp:BoundField>
                                <asp:BoundField HeaderText="Applicant Account No" DataField="ApplicantAccountNo">
                                    <HeaderStyle CssClass="grid-1" HorizontalAlign="Left" />
                                </asp:BoundField>
                                <asp:BoundField HeaderText="Customer Ref No" DataField="CustomerRefNo">
                                    <HeaderStyle CssClass="grid-1" HorizontalAlign="Left" />
                                </asp:BoundField>
                                <asp:BoundField HeaderText="Applicant ContactNo" DataField="ApplicantContactNo">
                                    <HeaderStyle CssClass="grid-1" HorizontalAlign="Left" />
                                </asp:BoundField>
                                <asp:BoundField HeaderText="Shipper Name" DataField="ShipperName">
                                    <HeaderStyle CssClass="grid-1" HorizontalAlign="Left" />
                                </asp:BoundField>
                                <asp:BoundField HeaderText="Goods Qty" DataField="GoodsQty">
                                    <HeaderStyle CssClass="grid-1" HorizontalAlign="Left" />
                                </asp:BoundField>
                                <asp:BoundField HeaderText="Goods Amount" DataField="GoodsAmount" HtmlEncode="False" DataFormatString="{0:#0.00}">
                                    <HeaderStyle CssClass="grid-1" HorizontalAlign="Left" />
                                </asp:BoundField>
                                <asp:BoundField HeaderText="Goods Currency" DataField="GoodsCurrency">
                                    <HeaderStyle CssClass="grid-1" HorizontalAlign="Left" />
                                </asp:BoundField>
                                <asp:BoundField HeaderText="Shipping DocumentNo" DataField="ShippingDocumentNo">
                                    <HeaderStyle CssClass="grid-1" HorizontalAlign="Left" />
                                </asp:BoundField>
                            </Columns>
                        </asp:GridView>
                    </td>
                </tr>
                <tr>
                    <td class="bold" style="border:0;">
                        <asp:Button ID="uxBack" runat="server" Width="75" Text="Back" CssClass="submit" />
                    </td>
                </tr>
            </table>
        </asp:View>
    </asp:MultiView>
</asp:Content>
