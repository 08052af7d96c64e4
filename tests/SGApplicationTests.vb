''' <summary>
''' The jobs of the Shipping Guarantee page, driven over HTTP as a browser does. All tests sign in
''' as the same demo customer and share its applications, so they run one at a time.
''' </summary>
Public Class SGApplicationTests

    ''' <summary>
    ''' Ids of the three product radio buttons; the tests expect all three enabled on a new form and
    ''' all three disabled once a search runs or a stored application is loaded.
    ''' </summary>
    Private Shared ReadOnly Products As String() = {"uxLC", "uxSG", "uxBG"}

    ''' <summary>
    ''' The fields are "name=value" changes for SitePage.Click, which adds the content prefix to
    ''' each name. The apostrophe and the line break in the address check that text survives the
    ''' round trip. "uxShipmentDate$uxDate" names the text box inside the date picker. No shipping
    ''' document is chosen here, so callers add one.
    ''' </summary>
    Private Shared Function NewApplication(ByVal refNo As String) As String()
        Return {"uxApplicantName=Ann O'Neil", "uxApplicantAddress=1 Quay Road" & vbLf & "Port Town", "uxCustomerRefNo=" & refNo,
            "uxApplicantContactNo=555 0100", "uxShipperName=Blue Lines", "uxShippingCompanyName=Sea Freight",
            "uxConsigneeName=Cargo Ltd", "uxConsigneeAddress=9 Dock Street", "uxBillOfLadingNo=BL-77", "uxVesselName=Aurora",
            "uxVoyageFlightNo=V-12", "uxShipmentDate$uxDate=12/20/2026", "uxGoodsDescription=Steel coils", "uxGoodsQty=40",
            "uxGoodsAmount=1234.5", "uxGoodsCurrency=2", "uxPlaceOfLoading=Rotterdam", "uxPlaceOfDischarge=Mumbai"}
    End Function

    ''' <summary>
    ''' Posts back the way the radio's auto-postback does: the radio is the event target, the
    ''' argument is empty, and the "ShippingDocument" group carries that radio's id. For example,
    ''' type "OtherRefNo" posts ShippingDocument=uxRBIsOtherRefNo. The returned page renders only
    ''' that type's number box, as J02 checks.
    ''' </summary>
    Private Shared Function ChooseDocument(ByVal page As SitePage, ByVal type As String) As SitePage
        Return page.PostBack("uxRBIs" & type, "", "ShippingDocument=uxRBIs" & type)
    End Function

    ''' <summary>Saves a new application with a unique customer ref no, and returns that ref no.</summary>
    Private Shared Function SaveNew(ByVal page As SitePage, Optional ByVal type As String = "LetterOfCredit") As String
        ' The "N" format gives 32 hex digits, and the first 8 are kept. So each call gives a ref
        ' no such as "CR-1a2b3c4d", which finds this test's row among the applications that all
        ' tests share.
        Dim refNo As String = "CR-" & Guid.NewGuid().ToString("N").Substring(0, 8)
        ' Open starts from a fresh GET, so nothing is left over from an earlier form. Choosing the
        ' type must come first, because its number box only exists after that postback.
        ChooseDocument(page.Open(), type)
        ' The document number goes in the chosen type's box. For example, type "CollectionBillNo"
        ' with ref no "CR-1a2b3c4d" adds "uxTXTIsCollectionBillNo=DOC-CR-1a2b3c4d".
        page.Click("uxSave", NewApplication(refNo).Append("uxTXTIs" & type & "=DOC-" & refNo).ToArray())
        Assert.Equal({"Record saved successfully."}, page.Alerts())
        Return refNo
    End Function

    ''' <summary>Searches and pages through the grid for the application with this ref no.</summary>
    Private Shared Function FindRow(ByVal page As SitePage, ByVal refNo As String) As List(Of String)
        ' Opens the form and searches, so the loop below starts on grid page 1.
        page.Open().Click("uxSearch")
        Dim pageNo As Integer = 1
        Do
            Dim rows As List(Of List(Of String)) = page.GridRows()
            ' cells(3) is the customer ref no. Once the select link is put in front on the next
            ' line, every index moves up by one: row(3) becomes the account no, row(4) the ref no
            ' and row(10) the shipping document no.
            Dim index As Integer = rows.FindIndex(Function(cells) cells(3) = refNo)
            ' This assumes the grid renders exactly one select link per row, in the same order as
            ' the rows GridRows returns.
            If index >= 0 Then Return rows(index).Prepend(page.SelectLinks()(index)).ToList()
            pageNo += 1
            ' A pager link for the next page exists only while more rows remain. For example, on
            ' page 1 with no "Page$2" in the HTML, the ref no is not stored and the function
            ' returns Nothing.
            If Not page.Html.Contains("Page$" & pageNo) Then Return Nothing
            ' Posts the pager's argument, as clicking its link does, and the loop then reads that
            ' page's rows.
            page.PostBack("uxSGApplicationGrid", "Page$" & pageNo)
        Loop
    End Function

    Private Shared Function OpenStored(ByVal page As SitePage, ByVal refNo As String) As SitePage
        ' Turns a link like "SGApplication.aspx?openmode=select&sgid=5" into
        ' "?openmode=select&sgid=5" on the test address. If the ref no is not found, FindRow
        ' returns Nothing and this line throws.
        Return page.Open("?" & FindRow(page, refNo)(0).Split("?"c)(1))
    End Function

    <Fact>
    Public Sub J01_OpenNew_ShowsEmptyFormForSignedInCustomer()
        ' A new SitePage has no session cookie, so the server starts a new session for the demo
        ' customer.
        Dim page As SitePage = New SitePage().Open()
        Assert.Equal(HttpStatusCode.OK, page.Response.StatusCode)
        Assert.Contains("<form method=""post""", page.Html)
        Assert.True(page.IsEnabled("uxSave"))
        Assert.False(page.IsEnabled("uxUpdate"))
        Assert.False(page.IsEnabled("uxDelete"))
        ' The confirm runs only in a browser; SitePage.Click posts the button directly, so delete
        ' tests never see it.
        Assert.Contains("return confirm(", page.Tag("uxDelete"))
        Assert.Null(page.Tag("uxlSGApplicationId"))
        Assert.True(Products.All(AddressOf page.IsEnabled))
        Dim currencies As List(Of String) = page.OptionTexts("uxGoodsCurrency")
        Assert.Equal("Select", currencies(0))
        Assert.Contains("EUR", currencies)
        ' These are the two accounts the demo sign-in stores in the session, and account 1002 is
        ' preselected.
        Assert.Equal({"Select", "SAV-0001001 Savings", "CUR-0001002 Current"}, page.OptionTexts("uxApplicantAccNo"))
        Assert.Equal("CUR-0001002 Current", page.SelectedOptionText("uxApplicantAccNo"))
        Assert.Empty(page.Alerts())
    End Sub

    <Fact>
    Public Sub J02_ChooseDocumentType_ShowsOnlyThatNumberBox()
        Dim types As String() = {"LetterOfCredit", "CollectionBillNo", "OtherRefNo"}
        Dim page As New SitePage()
        For Each type As String In types
            ChooseDocument(page.Open(), type)
            ' Builds a Boolean per type, which must match "is the box rendered". For example,
            ' "CollectionBillNo" must give {False, True, False}.
            Assert.Equal(types.Select(Function(t) t = type), types.Select(Function(t) page.Tag("uxTXTIs" & t) IsNot Nothing))
        Next
    End Sub

    <Fact>
    Public Sub J03_Save_StoresApplicationAndClearsForm()
        Dim page As New SitePage()
        Dim refNo As String = SaveNew(page, "CollectionBillNo")
        Assert.Equal("", page.Field("uxApplicantName"))
        ' No radio is checked after saving, so the group posts nothing and Field returns Nothing.
        Assert.Null(page.Field("ShippingDocument"))
        Dim row As List(Of String) = FindRow(page, refNo)
        ' row(3) is the session's account 1002; row(10) is the collection bill number, because
        ' that type was chosen.
        Assert.Equal({"1002", "DOC-" & refNo}, {row(3), row(10)})
    End Sub

    <Fact>
    Public Sub J03_SaveAndUpdate_CheckTheShippingDocument()
        Dim page As SitePage = New SitePage().Open()
        ' NewApplication posts no radio, so the save stops before the number box is checked.
        page.Click("uxSave", NewApplication("CR-none"))
        Assert.Equal({"Select Shipping Document"}, page.Alerts())
        ChooseDocument(page, "OtherRefNo").Click("uxSave", NewApplication("CR-none"))
        Assert.Equal({"Enter Shipping Document No"}, page.Alerts())

        Dim refNo As String = SaveNew(page)
        ' Posts the radio group with an empty value, so the stored document type is not submitted.
        OpenStored(page, refNo).Click("uxUpdate", "ShippingDocument=")
        Assert.Equal({"Select Shipping Document"}, page.Alerts())
        OpenStored(page, refNo).Click("uxUpdate", "uxTXTIsLetterOfCredit=")
        Assert.Equal({"Enter Shipping Document No"}, page.Alerts())
        ' Neither failed update changed the stored number.
        Assert.Equal("DOC-" & refNo, FindRow(page, refNo)(10))
    End Sub

    <Fact>
    Public Sub J03_Save_WithEmptyRequiredFields_ShowsValidatorMessages()
        ' A fresh form posts only empty inputs, so the save is stopped by the validators.
        Dim page As SitePage = New SitePage().Open().Click("uxSave")
        Dim summary As String = page.Summary()
        ' "Select Shipping Date" comes from the date picker's validator. Its Display is None, so
        ' the message shows only in the summary.
        For Each message As String In {"Enter Applicant Name", "Enter Voyage Flight No", "Select Shipping Date", "Select Goods Currency"}
            Assert.Contains(message, summary)
        Next
    End Sub

    <Fact>
    Public Sub J04_Search_ListsApplicationsWithSelectLinks()
        Dim page As New SitePage()
        Dim refNo As String = SaveNew(page)
        Dim row As List(Of String) = FindRow(page, refNo)
        Assert.Matches("^SGApplication\.aspx\?openmode=select&sgid=\d+$", row(0))
        ' The posted 1234.5 comes back as "1234.50", and currency value 2 is listed as "EUR".
        Assert.Equal({"Ann O'Neil", refNo, "1234.50", "EUR", "DOC-" & refNo}.ToList(),
                     {row(2), row(4), row(8), row(9), row(10)}.ToList())
        Assert.False(Products.Any(AddressOf page.IsEnabled))
    End Sub

    <Fact>
    Public Sub J04_Search_WithNoApplications_SaysRecordDoesNotExist()
        Dim page As New SitePage()
        ' Deletes every application of the shared demo customer, one per pass, until a search
        ' lists none. The search is repeated each pass, so the list is never stale.
        Do While page.Open().Click("uxSearch").SelectLinks().Count > 0
            page.Open("?" & page.SelectLinks()(0).Split("?"c)(1)).Click("uxDelete")
        Loop
        ' Html is from the last search, which found nothing.
        Assert.Equal({"Record does not exists."}, page.Alerts())
        Assert.NotNull(page.Tag("uxBack"))
    End Sub

    <Fact>
    Public Sub J05_GridPager_ShowsTheNextRows()
        Dim page As New SitePage()
        ' Saves one application at a time until the pager offers page 2. If the customer already
        ' has more than one page, nothing is saved.
        Do While Not page.Open().Click("uxSearch").Html.Contains("Page$2")
            SaveNew(page)
        Loop
        Dim first As List(Of String) = page.SelectLinks()
        ' The test relies on the grid showing 10 rows per page.
        Assert.Equal(10, first.Count)
        Dim second As List(Of String) = page.PostBack("uxSGApplicationGrid", "Page$2").SelectLinks()
        Assert.NotEmpty(second)
        ' No application listed on page 2 may also appear on page 1.
        Assert.Empty(second.Intersect(first))
    End Sub

    <Fact>
    Public Sub J06_Back_ReturnsToFormWithRadiosForItsState()
        Dim page As SitePage = New SitePage().Open().Click("uxSearch").Click("uxBack")
        Assert.NotNull(page.Tag("uxSave"))
        Assert.True(Products.All(AddressOf page.IsEnabled))

        ' Checks Back in both states: first from a search on a new form, then from a search on a
        ' loaded application.
        OpenStored(page, SaveNew(page)).Click("uxSearch").Click("uxBack")
        Assert.NotNull(page.Tag("uxlSGApplicationId"))
        Assert.False(Products.Any(AddressOf page.IsEnabled))
    End Sub

    <Fact>
    Public Sub J07_OpenStored_ShowsEveryFieldInLoadedState()
        Dim page As New SitePage()
        Dim refNo As String = SaveNew(page, "OtherRefNo")
        ' Takes the text after the last "=" of the select link. For example, "…&sgid=5" gives "5".
        Dim sgid As String = FindRow(page, refNo)(0).Split("="c).Last()
        OpenStored(page, refNo)
        ' The amount is left out here because it comes back reformatted; it is checked below.
        For Each field As String In NewApplication(refNo).Where(Function(f) Not f.StartsWith("uxGoodsAmount"))
            Dim parts As String() = field.Split("="c, 2)
            Assert.Equal(parts(1), page.Field(parts(0)))
        Next
        Assert.Equal("1234.50", page.Field("uxGoodsAmount"))
        Assert.Equal("uxRBIsOtherRefNo", page.Field("ShippingDocument"))
        Assert.Equal("DOC-" & refNo, page.Field("uxTXTIsOtherRefNo"))
        Assert.Null(page.Tag("uxTXTIsLetterOfCredit"))
        ' Searches the HTML from the application-number tag onward for the id as element text, for
        ' example ">5<".
        Assert.Contains(">" & sgid & "<", page.Html.Substring(page.Html.IndexOf(page.Tag("uxSGApplicationNo"))))
        Assert.False(page.IsEnabled("uxSave"))
        Assert.True(page.IsEnabled("uxUpdate") AndAlso page.IsEnabled("uxDelete"))
        Assert.False(Products.Any(AddressOf page.IsEnabled))
    End Sub

    <Fact>
    Public Sub J08_Update_StoresTheNewValues()
        Dim page As New SitePage()
        Dim refNo As String = SaveNew(page)
        ' The update click below posts the form rendered by this postback, so the new type and its
        ' empty box are included.
        ChooseDocument(OpenStored(page, refNo), "CollectionBillNo")
        page.Click("uxUpdate", "uxApplicantName=Raj Patel", "uxGoodsAmount=99", "uxTXTIsCollectionBillNo=CB-5")
        Assert.Equal({"Record updated successfully."}, page.Alerts())
        Assert.Equal("", page.Field("uxApplicantName"))
        OpenStored(page, refNo)
        ' The currency was not changed, so it keeps value 2; the amount 99 comes back as "99.00".
        Assert.Equal({"Raj Patel", "99.00", "2", "uxRBIsCollectionBillNo", "CB-5"},
                     {"uxApplicantName", "uxGoodsAmount", "uxGoodsCurrency", "ShippingDocument", "uxTXTIsCollectionBillNo"}.Select(AddressOf page.Field))
    End Sub

    <Fact>
    Public Sub J09_Delete_RemovesTheApplication()
        Dim page As New SitePage()
        Dim refNo As String = SaveNew(page)
        ' Goes straight to the server, because SitePage does not run the confirm script.
        OpenStored(page, refNo).Click("uxDelete")
        Assert.Equal({"Record deleted successfully."}, page.Alerts())
        Assert.Equal("", page.Field("uxApplicantName"))
        Assert.Null(FindRow(page, refNo))
    End Sub

    <Fact>
    Public Sub J10_Cancel_ClearsTheLoadedForm()
        Dim page As New SitePage()
        OpenStored(page, SaveNew(page)).Click("uxCancel", "uxGoodsQty=12")
        Assert.True(NewApplication("").Select(Function(f) f.Split("="c)(0)).Where(Function(n) n <> "uxGoodsCurrency").All(Function(n) page.Field(n) = ""))
        Assert.Null(page.Field("ShippingDocument"))
        Assert.Null(page.Tag("uxTXTIsLetterOfCredit"))
        Assert.Equal("Select", page.SelectedOptionText("uxGoodsCurrency"))
        Assert.True(page.IsEnabled("uxSave"))
        Assert.False(page.IsEnabled("uxUpdate") OrElse page.IsEnabled("uxDelete"))
        Assert.Null(page.Tag("uxlSGApplicationId"))
        Assert.True(Products.All(AddressOf page.IsEnabled))
    End Sub

    <Fact>
    Public Sub J11_ProductRadios_RedirectToTheProductPages()
        Dim page As New SitePage()
        ' The client does not follow redirects, so the test reads the redirect target from the
        ' Location header.
        page.Open().PostBack("uxLC", "", "Product=uxLC")
        Assert.Equal("/LCApplication.aspx?Isimport=1", page.Response.Headers.Location.OriginalString)
        page.Open().PostBack("uxBG", "", "Product=uxBG")
        Assert.Equal("/BG/BGApplication.aspx?", page.Response.Headers.Location.OriginalString)
    End Sub

    <Fact>
    Public Sub Errors_ReachTheUserAsAlerts_QuotesIntact()
        ' The query decodes to the non-numeric id x'y"z, which should reach the user as an alert,
        ' not as an error page.
        Dim page As SitePage = New SitePage().Open("?sgid=x'y%22z")
        Assert.Equal(HttpStatusCode.OK, page.Response.StatusCode)
        ' Alerts unescapes the script string, so both quotes must read as the user sees them: the
        ' alert shows the bad id inside double quotes.
        Assert.Contains("""x'y""z""", Assert.Single(page.Alerts()))
    End Sub

End Class
