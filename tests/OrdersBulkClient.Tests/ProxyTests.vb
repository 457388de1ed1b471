' Through the proxies against the orders web services stand-in (stubs/OrdersService) on 127.0.0.1:8090, whose store
' all seven share. The seeded orders 10248 to 10250 are only read; the tests change only orders they insert.
Public Class ProxyTests

    Private Const Address As String = "http://127.0.0.1:8090/"

    <Fact>
    Public Sub SeededOrderIsReadBackWithItsDetails()
        Dim proxy As New OrdersXP1.OrdersXP1() With {.Url = Address & "OrdersXP1.asmx"}
        ' Seeded order 10248 is read through the SP form: customer, freight, shipped date and its
        ' three details in product order.
        Dim order As OrdersXP1.Order = proxy.GetOrderSP(10248)
        Assert.Equal("VINET", order.CustomerID)
        Assert.Equal(32.38D, order.Freight)
        Assert.Equal(New Date(1996, 7, 16), order.ShippedDate.Date)
        Assert.Equal({11, 42, 72}, order.OrderDetails.Select(Function(detail) detail.ProductID).ToArray())
        Assert.Equal(9.8D, order.OrderDetails(1).UnitPrice)

        ' Order 10249 is read through the async SQL pair, and the city with an umlaut must come
        ' back intact.
        order = proxy.EndGetOrderSQL(proxy.BeginGetOrderSQL(10249, Nothing, Nothing))
        Assert.Equal("Münster", order.ShipCity)
        Assert.Equal(2, order.OrderDetails.Length)
    End Sub

    <Fact>
    Public Sub InsertUpdateAndDeleteAreSeenByLaterReads()
        Dim proxy As New OrdersXP1.OrdersXP1() With {.Url = Address & "OrdersXP1.asmx"}
        ' The inserted copy is of seeded order 10250, which is itself only read.
        Dim order As OrdersXP1.Order = proxy.GetOrderSP(10250)
        Dim id As Integer = proxy.InsertOrderSP(order)
        Assert.True(id > 10250)
        order = proxy.GetOrderSQL(id)
        Assert.Equal("HANAR", order.CustomerID)
        ' Every copied detail carries the new order's id, not 10250.
        Assert.All(order.OrderDetails, Sub(detail) Assert.Equal(id, detail.OrderID))

        order.ShipCity = "Recife"
        ' Only the third detail is kept, and afterwards it is the only one read back, so an update
        ' replaces the details.
        order.OrderDetails = {order.OrderDetails(2)}
        Assert.Equal(1, proxy.UpdateOrderSQL(order))
        order = proxy.GetOrderSP(id)
        Assert.Equal("Recife", order.ShipCity)
        Assert.Equal(65, order.OrderDetails.Single().ProductID)
        ' Updating the copy left the original's city untouched.
        Assert.Equal("Rio de Janeiro", proxy.GetOrderSP(10250).ShipCity)

        ' Delete and update return affected-row counts: 1 for the first delete, then 0 for the
        ' vanished id, whose read gives Nothing.
        Assert.Equal(1, proxy.DeleteOrderSQL(id))
        Assert.Null(proxy.GetOrderSP(id))
        Assert.Equal(0, proxy.DeleteOrderSP(id))
        Assert.Equal(0, proxy.UpdateOrderSP(order))
    End Sub

    <Fact>
    Public Sub ParamFormsWorkOnTheSameStore()
        ' Two proxies on different endpoints use one store: an order written through OrdersMS7's
        ' Param form is read and deleted via OrdersMS10.
        Dim proxy As New XP1OrdersMS7.OrdersMS7() With {.Url = Address & "OrdersMS7.asmx"}
        Dim other As New XP1OrdersMS10.OrdersMS10() With {.Url = Address & "OrdersMS10.asmx"}
        Dim order As XP1OrdersMS7.Order = proxy.GetOrderParam(10249)
        order.CustomerID = "ALFKI"
        Dim id As Integer = proxy.InsertOrderParam(order)
        order = proxy.GetOrderParam(id)
        order.Freight = 1.5D
        Assert.Equal(1, proxy.UpdateOrderParam(order))
        Assert.Equal(1.5D, other.GetOrderParam(id).Freight)
        Assert.Equal("ALFKI", other.GetOrderParam(id).CustomerID)
        Assert.Equal(1, other.DeleteOrderSP(id))
    End Sub

    <Fact>
    Public Sub DatasetNestedGivesTwoRelatedTablesAndTheReturnCode()
        ' Both DataSet proxies run through one loop, late-bound, since their types differ.
        For Each proxy As Object In New Object() {
                New DatasetMS7.NWOrdersWS() With {.Url = Address & "NWOrdersWS.asmx"},
                New DatasetXP1.NWOrdersWS() With {.Url = Address & "NWOrdersWSBare.asmx"}}
            Dim returnValue As Integer = -1
            ' returnValue comes back by reference, and 0 is the expected return code.
            Dim data As DataSet = proxy.DatasetNested(10250, returnValue)
            Assert.Equal(0, returnValue)
            Dim order As DataRow = data.Tables("Orders").Rows.Cast(Of DataRow)().Single()
            Assert.Equal(10250, order("OrderID"))
            ' The one nested relation links the order to its details, whose product ids are 41, 51
            ' and 65.
            Dim relation As DataRelation = data.Relations.Cast(Of DataRelation)().Single()
            Assert.True(relation.Nested)
            Assert.Equal({41, 51, 65}, order.GetChildRows(relation).Select(Function(detail) CInt(detail("ProductID"))).ToArray())
        Next
    End Sub

    <Fact>
    Public Sub XMLObjectsNestedGivesTheOrderAsXmlAndTheResultCode()
        For Each proxy As Object In New Object() {
                New MS10DiffGramMS7.NWOrdersMS7() With {.Url = Address & "NWOrdersMS7.asmx"},
                New miralix_ms7.NWOrdersMS10() With {.Url = Address & "NWOrdersMS10.asmx"}}
            ' Each call returns two items: the order as an XML node with three OrderDetails
            ' children, then the integer result code 0.
            Dim items() As Object = proxy.XMLObjectsNested(10248)
            Assert.Equal(2, items.Length)
            Dim order As System.Xml.XmlNode = Assert.IsAssignableFrom(Of System.Xml.XmlNode)(items(0))
            Assert.Equal("VINET", order.SelectSingleNode("CustomerID").InnerText)
            Assert.Equal(3, order.SelectNodes("OrderDetails").Count)
            Assert.Equal(0, items(1))
        Next
    End Sub

End Class
