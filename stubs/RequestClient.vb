' Stand-in for the client of the bank's help-desk web service, which is outside this project.
' It does the service's work in memory: the applications live as long as the web application and
' are shared by every request and session.
Namespace MelleLio.WsHelpDesk.Proxy
    Public Class RequestClient

        Private Shared ReadOnly Applications As DataTable = CreateApplicationTable()
        Private Shared ReadOnly Currencies As DataTable = CreateCurrencyTable()
        Private Shared LastSGApplicationId As Integer

        Private Shared ReadOnly SearchColumns As String() = {"SGApplicationId", "ApplicantName", "ApplicantAccountNo",
            "CustomerRefNo", "ApplicantContactNo", "ShipperName", "GoodsQty", "GoodsAmount", "GoodsCurrency", "ShippingDocumentNo"}

        Private Shared Function CreateApplicationTable() As DataTable
            Dim table As New DataTable("SGApplication")
            For Each name As String In {"SGApplicationId", "AccountId", "OrgElementId", "UserId"}
                table.Columns.Add(name, GetType(Integer))
            Next
            For Each name As String In {"IsCollectionBillNo", "IsLetterOfCredit", "IsOtherRefNo"}
                table.Columns.Add(name, GetType(Boolean))
            Next
            For Each name As String In {"ApplicantName", "ApplicantAddress", "ApplicantAccountNo", "CustomerRefNo",
                    "ApplicantContactNo", "ShipperName", "ConsigneeName", "ConsigneeAddress", "BillOfLadingNo", "VesselName",
                    "VoyageFlightNo", "ShipmentDate", "ShippingCompanyName", "GoodsDescription", "GoodsQty"}
                table.Columns.Add(name, GetType(String))
            Next
            table.Columns.Add("GoodsAmount", GetType(Decimal))
            For Each name As String In {"GoodsCurrency", "PlaceOfLoading", "PlaceOfDischarge", "CollectionBillNo",
                    "LetterOfCreditNo", "OtherRefNo", "ShippingDocumentNo"}
                table.Columns.Add(name, GetType(String))
            Next
            Return table
        End Function

        Private Shared Function CreateCurrencyTable() As DataTable
            Dim table As New DataTable("Currency")
            table.Columns.Add("CurrencyId", GetType(Integer))
            table.Columns.Add("CurrencyCode", GetType(String))
            Dim codes As String() = {"USD", "EUR", "GBP", "INR", "JPY"}
            For i As Integer = 0 To codes.Length - 1
                table.Rows.Add(i + 1, codes(i))
            Next
            Return table
        End Function

        Private Shared Function AsDataSet(ByVal table As DataTable) As DataSet
            Dim ds As New DataSet()
            ds.Tables.Add(table)
            Return ds
        End Function

        Private Shared Function FindApplications(ByVal filter As String, ByVal ParamArray values() As Object) As DataRow()
            Return Applications.Select(String.Format(Globalization.CultureInfo.InvariantCulture, filter, values))
        End Function

        Private Shared Function CopyOf(ByVal rows As DataRow()) As DataTable
            Dim result As DataTable = Applications.Clone()
            For Each row As DataRow In rows
                result.ImportRow(row)
            Next
            Return result
        End Function

        Public Function BindCurrency() As DataSet
            SyncLock Applications
                Return AsDataSet(Currencies.Copy())
            End SyncLock
        End Function

        ''' <summary>
        ''' sgApplicationId 0 adds a new application; any other id replaces that application's
        ''' fields. Returns the sgApplicationId it was given.
        ''' </summary>
        Public Function SaveSGApplication(ByVal accountId As Integer, ByVal sgApplicationId As Integer,
                ByVal isCollectionBillNo As Boolean, ByVal isLetterOfCredit As Boolean, ByVal isOtherRefNo As Boolean,
                ByVal applicantName As String, ByVal applicantAddress As String, ByVal applicantAccountNo As String,
                ByVal customerRefNo As String, ByVal applicantContactNo As String, ByVal shipperName As String,
                ByVal consigneeName As String, ByVal consigneeAddress As String, ByVal billOfLadingNo As String,
                ByVal vesselName As String, ByVal voyageFlightNo As String, ByVal shipmentDate As String,
                ByVal shippingCompanyName As String, ByVal goodsDescription As String, ByVal goodsQty As String,
                ByVal goodsAmount As Decimal, ByVal goodsCurrency As Integer, ByVal placeOfLoading As String,
                ByVal placeOfDischarge As String, ByVal collectionBillNo As String, ByVal letterOfCreditNo As String,
                ByVal otherRefNo As String, ByVal userId As Integer, ByVal orgElementId As Integer) As Integer
            SyncLock Applications
                Dim row As DataRow
                If sgApplicationId = 0 Then
                    LastSGApplicationId += 1
                    row = Applications.NewRow()
                    row("SGApplicationId") = LastSGApplicationId
                    row("AccountId") = accountId
                    row("OrgElementId") = orgElementId
                Else
                    Dim found As DataRow() = FindApplications("SGApplicationId = {0}", sgApplicationId)
                    If found.Length = 0 Then Return sgApplicationId
                    row = found(0)
                End If
                Dim currency As DataRow() = Currencies.Select("CurrencyId = " & goodsCurrency)
                Dim shippingDocumentNo As String = otherRefNo
                If isLetterOfCredit Then
                    shippingDocumentNo = letterOfCreditNo
                ElseIf isCollectionBillNo Then
                    shippingDocumentNo = collectionBillNo
                End If
                row.ItemArray = {row("SGApplicationId"), row("AccountId"), row("OrgElementId"), userId,
                    isCollectionBillNo, isLetterOfCredit, isOtherRefNo, applicantName, applicantAddress, applicantAccountNo,
                    customerRefNo, applicantContactNo, shipperName, consigneeName, consigneeAddress, billOfLadingNo,
                    vesselName, voyageFlightNo, shipmentDate, shippingCompanyName, goodsDescription, goodsQty, goodsAmount,
                    If(currency.Length > 0, currency(0)("CurrencyCode"), DBNull.Value), placeOfLoading, placeOfDischarge,
                    collectionBillNo, letterOfCreditNo, otherRefNo, shippingDocumentNo}
                If row.RowState = DataRowState.Detached Then Applications.Rows.Add(row)
                Return sgApplicationId
            End SyncLock
        End Function

        Public Function SearchSGApplication(ByVal accountId As Integer, ByVal orgElementId As Integer) As DataSet
            SyncLock Applications
                Dim found As DataTable = CopyOf(FindApplications("AccountId = {0} AND OrgElementId = {1}", accountId, orgElementId))
                Return AsDataSet(found.DefaultView.ToTable("SGApplication", False, SearchColumns))
            End SyncLock
        End Function

        Public Function LoadSGApplication(ByVal sgApplicationId As Integer, ByVal orgElementId As Integer) As DataSet
            SyncLock Applications
                Return AsDataSet(CopyOf(FindApplications("SGApplicationId = {0} AND OrgElementId = {1}", sgApplicationId, orgElementId)))
            End SyncLock
        End Function

        Public Sub DeleteSGApplication(ByVal sgApplicationId As Integer, ByVal orgElementId As Integer)
            SyncLock Applications
                For Each row As DataRow In FindApplications("SGApplicationId = {0} AND OrgElementId = {1}", sgApplicationId, orgElementId)
                    Applications.Rows.Remove(row)
                Next
            End SyncLock
        End Sub

        Public Sub Close()
        End Sub

    End Class
End Namespace
