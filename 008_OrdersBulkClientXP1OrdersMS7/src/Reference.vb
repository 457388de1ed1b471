' Wraps a remote SOAP orders service as a client class whose methods each send one HTTP request
' and cast the reply back to a local type. Each of the eleven operations comes as a blocking
' method plus a Begin/End pair. The Begin method starts the same request and returns an
' IAsyncResult, which must later be passed to the matching End method to get the result or the
' error. Orders travel as Order objects holding an array of OrderDetail lines, both serialized by
' XmlSerializer under the service's XML namespace. The Get calls return an Order, while Insert,
' Update and Delete return an Integer from the service.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


''' <summary>
''' DesignerCategory makes Visual Studio open the class as code rather than in a designer, and
''' DebuggerStepThrough makes the debugger step over these thin wrappers. The binding attribute
''' names the SOAP binding and XML namespace that the method attributes below refer to.
''' </summary>
<System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="OrdersMS7Soap", [Namespace]:="http://miralix.ws/orders/ordersms7")>  _
Public Class OrdersMS7
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
    
    ''' <summary>
    ''' The endpoint is fixed here, but Url can be set after construction to point the same proxy at
    ''' another server, because each call reads Url when it is sent.
    ''' </summary>
    Public Sub New()
        MyBase.New
        Me.Url = "http://miralix-xp1/OrdersWS/OrdersMS7.asmx"
    End Sub
    
    ''' <summary>
    ''' In document/literal wrapped style the request body is one element named after the operation,
    ''' with children named after the parameters, so renaming intOrderID changes the XML that is
    ''' sent. The first argument is the SOAPAction header value.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://miralix.ws/orders/ordersms7/GetOrderParam", RequestNamespace:="http://miralix.ws/orders/ordersms7", ResponseNamespace:="http://miralix.ws/orders/ordersms7", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function GetOrderParam(ByVal intOrderID As Integer) As Order
        ' Invoke serializes the arguments in this array's order and posts them, and it throws a
        ' SoapException if the server answers with a fault. The returned array holds the return
        ' value first, then any out parameters.
        Dim results() As Object = Me.Invoke("GetOrderParam", New Object() {intOrderID})
        ' results(0) is the deserialized return element, and if it is Nothing the cast yields
        ' Nothing rather than throwing.
        Return CType(results(0),Order)
    End Function
    
    ''' <summary>
    ''' Starts the same request without blocking. The callback runs when the reply arrives, and
    ''' asyncState comes back through IAsyncResult.AsyncState.
    ''' </summary>
    Public Function BeginGetOrderParam(ByVal intOrderID As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("GetOrderParam", New Object() {intOrderID}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' Must receive the IAsyncResult returned by BeginGetOrderParam on this same proxy instance.
    ''' </summary>
    Public Function EndGetOrderParam(ByVal asyncResult As System.IAsyncResult) As Order
        ' EndInvoke waits for the reply if it has not yet arrived, and it rethrows any fault or
        ' transport error from the call, so errors surface here rather than in the Begin method.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),Order)
    End Function
    
    ''' <summary>
    ''' Sends the whole Order, including its OrderDetails array, as the objOrder element. The
    ''' returned Integer is whatever the service chooses to report.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://miralix.ws/orders/ordersms7/UpdateOrderParam", RequestNamespace:="http://miralix.ws/orders/ordersms7", ResponseNamespace:="http://miralix.ws/orders/ordersms7", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function UpdateOrderParam(ByVal objOrder As Order) As Integer
        Dim results() As Object = Me.Invoke("UpdateOrderParam", New Object() {objOrder})
        ' Converting the boxed reply with CType turns a Nothing reply into 0 instead of throwing.
        Return CType(results(0),Integer)
    End Function
    
    ''' <summary>
    ''' Same pattern as the other Begin methods, with the Order object as the only argument.
    ''' </summary>
    Public Function BeginUpdateOrderParam(ByVal objOrder As Order, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("UpdateOrderParam", New Object() {objOrder}, callback, asyncState)
    End Function
    
    Public Function EndUpdateOrderParam(ByVal asyncResult As System.IAsyncResult) As Integer
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),Integer)
    End Function
    
    ''' <summary>
    ''' Same request shape as UpdateOrderParam. Only the operation name and SOAPAction differ, so
    ''' the server alone decides the different behaviour.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://miralix.ws/orders/ordersms7/InsertOrderParam", RequestNamespace:="http://miralix.ws/orders/ordersms7", ResponseNamespace:="http://miralix.ws/orders/ordersms7", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function InsertOrderParam(ByVal objOrder As Order) As Integer
        Dim results() As Object = Me.Invoke("InsertOrderParam", New Object() {objOrder})
        Return CType(results(0),Integer)
    End Function
    
    Public Function BeginInsertOrderParam(ByVal objOrder As Order, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("InsertOrderParam", New Object() {objOrder}, callback, asyncState)
    End Function
    
    Public Function EndInsertOrderParam(ByVal asyncResult As System.IAsyncResult) As Integer
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),Integer)
    End Function
    
    ''' <summary>
    ''' GetOrderSP, GetOrderSQL and GetOrderParam share one signature and reply type. They differ
    ''' only in the operation name sent as SOAPAction and as the wrapper element.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://miralix.ws/orders/ordersms7/GetOrderSP", RequestNamespace:="http://miralix.ws/orders/ordersms7", ResponseNamespace:="http://miralix.ws/orders/ordersms7", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function GetOrderSP(ByVal intOrderID As Integer) As Order
        Dim results() As Object = Me.Invoke("GetOrderSP", New Object() {intOrderID})
        Return CType(results(0),Order)
    End Function
    
    Public Function BeginGetOrderSP(ByVal intOrderID As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("GetOrderSP", New Object() {intOrderID}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' Like every End method, this rethrows errors from the request begun by BeginGetOrderSP.
    ''' </summary>
    Public Function EndGetOrderSP(ByVal asyncResult As System.IAsyncResult) As Order
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),Order)
    End Function
    
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://miralix.ws/orders/ordersms7/GetOrderSQL", RequestNamespace:="http://miralix.ws/orders/ordersms7", ResponseNamespace:="http://miralix.ws/orders/ordersms7", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function GetOrderSQL(ByVal intOrderID As Integer) As Order
        Dim results() As Object = Me.Invoke("GetOrderSQL", New Object() {intOrderID})
        Return CType(results(0),Order)
    End Function
    
    Public Function BeginGetOrderSQL(ByVal intOrderID As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("GetOrderSQL", New Object() {intOrderID}, callback, asyncState)
    End Function
    
    Public Function EndGetOrderSQL(ByVal asyncResult As System.IAsyncResult) As Order
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),Order)
    End Function
    
    ''' <summary>
    ''' The Update variants all send an Order and read back an Integer, differing only in operation
    ''' name.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://miralix.ws/orders/ordersms7/UpdateOrderSQL", RequestNamespace:="http://miralix.ws/orders/ordersms7", ResponseNamespace:="http://miralix.ws/orders/ordersms7", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function UpdateOrderSQL(ByVal objOrder As Order) As Integer
        Dim results() As Object = Me.Invoke("UpdateOrderSQL", New Object() {objOrder})
        Return CType(results(0),Integer)
    End Function
    
    Public Function BeginUpdateOrderSQL(ByVal objOrder As Order, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("UpdateOrderSQL", New Object() {objOrder}, callback, asyncState)
    End Function
    
    Public Function EndUpdateOrderSQL(ByVal asyncResult As System.IAsyncResult) As Integer
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),Integer)
    End Function
    
    ''' <summary>
    ''' The operation string passed to Invoke must match the name in the attribute above, or the
    ''' request is sent under the wrong wrapper element.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://miralix.ws/orders/ordersms7/UpdateOrderSP", RequestNamespace:="http://miralix.ws/orders/ordersms7", ResponseNamespace:="http://miralix.ws/orders/ordersms7", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function UpdateOrderSP(ByVal objOrder As Order) As Integer
        Dim results() As Object = Me.Invoke("UpdateOrderSP", New Object() {objOrder})
        Return CType(results(0),Integer)
    End Function
    
    Public Function BeginUpdateOrderSP(ByVal objOrder As Order, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("UpdateOrderSP", New Object() {objOrder}, callback, asyncState)
    End Function
    
    Public Function EndUpdateOrderSP(ByVal asyncResult As System.IAsyncResult) As Integer
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),Integer)
    End Function
    
    ''' <summary>
    ''' Insert variants take the same Order shape as updates, so the OrderID value is sent even
    ''' though the service may ignore it.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://miralix.ws/orders/ordersms7/InsertOrderSQL", RequestNamespace:="http://miralix.ws/orders/ordersms7", ResponseNamespace:="http://miralix.ws/orders/ordersms7", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function InsertOrderSQL(ByVal objOrder As Order) As Integer
        Dim results() As Object = Me.Invoke("InsertOrderSQL", New Object() {objOrder})
        Return CType(results(0),Integer)
    End Function
    
    Public Function BeginInsertOrderSQL(ByVal objOrder As Order, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("InsertOrderSQL", New Object() {objOrder}, callback, asyncState)
    End Function
    
    Public Function EndInsertOrderSQL(ByVal asyncResult As System.IAsyncResult) As Integer
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),Integer)
    End Function
    
    ''' <summary>
    ''' Same wire shape as InsertOrderSQL, under a different operation name.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://miralix.ws/orders/ordersms7/InsertOrderSP", RequestNamespace:="http://miralix.ws/orders/ordersms7", ResponseNamespace:="http://miralix.ws/orders/ordersms7", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function InsertOrderSP(ByVal objOrder As Order) As Integer
        Dim results() As Object = Me.Invoke("InsertOrderSP", New Object() {objOrder})
        Return CType(results(0),Integer)
    End Function
    
    Public Function BeginInsertOrderSP(ByVal objOrder As Order, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("InsertOrderSP", New Object() {objOrder}, callback, asyncState)
    End Function
    
    Public Function EndInsertOrderSP(ByVal asyncResult As System.IAsyncResult) As Integer
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),Integer)
    End Function
    
    ''' <summary>
    ''' Delete sends only the ID, not an Order, so the wrapper holds one integer element named
    ''' intOrderID.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://miralix.ws/orders/ordersms7/DeleteOrderSQL", RequestNamespace:="http://miralix.ws/orders/ordersms7", ResponseNamespace:="http://miralix.ws/orders/ordersms7", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function DeleteOrderSQL(ByVal intOrderID As Integer) As Integer
        Dim results() As Object = Me.Invoke("DeleteOrderSQL", New Object() {intOrderID})
        Return CType(results(0),Integer)
    End Function
    
    Public Function BeginDeleteOrderSQL(ByVal intOrderID As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("DeleteOrderSQL", New Object() {intOrderID}, callback, asyncState)
    End Function
    
    Public Function EndDeleteOrderSQL(ByVal asyncResult As System.IAsyncResult) As Integer
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),Integer)
    End Function
    
    ''' <summary>
    ''' Same request shape as DeleteOrderSQL, routed to a different operation name.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://miralix.ws/orders/ordersms7/DeleteOrderSP", RequestNamespace:="http://miralix.ws/orders/ordersms7", ResponseNamespace:="http://miralix.ws/orders/ordersms7", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function DeleteOrderSP(ByVal intOrderID As Integer) As Integer
        Dim results() As Object = Me.Invoke("DeleteOrderSP", New Object() {intOrderID})
        Return CType(results(0),Integer)
    End Function
    
    Public Function BeginDeleteOrderSP(ByVal intOrderID As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("DeleteOrderSP", New Object() {intOrderID}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' Must be paired with BeginDeleteOrderSP. Passing the result of another Begin call would read
    ''' back a reply of the wrong operation.
    ''' </summary>
    Public Function EndDeleteOrderSP(ByVal asyncResult As System.IAsyncResult) As Integer
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),Integer)
    End Function
End Class

''' <summary>
''' XmlType places Order in the service namespace. XmlSerializer maps each public field to an
''' element of the same name, in declaration order, so renaming or reordering fields changes the
''' message shape.
''' </summary>
<System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://miralix.ws/orders/ordersms7")>  _
Public Class Order
    
    ''' <summary>
    ''' This is the key that the Get and Delete calls take as a bare integer. On insert it is sent
    ''' like any other field.
    ''' </summary>
    Public OrderID As Integer
    
    ''' <summary>
    ''' String fields left as Nothing are omitted from the XML rather than sent as empty elements.
    ''' </summary>
    Public CustomerID As String
    
    Public EmployeeID As Integer
    
    ''' <summary>
    ''' Date is a value type, so the three date fields are always written. An unset one goes out as
    ''' Date.MinValue, and a missing element on reading leaves that default.
    ''' </summary>
    Public OrderDate As Date
    
    Public RequiredDate As Date
    
    Public ShippedDate As Date
    
    Public ShipVia As Integer
    
    ''' <summary>
    ''' Decimal maps to xs:decimal, which keeps the amount exact in base ten through serialization.
    ''' </summary>
    Public Freight As Decimal
    
    Public ShipName As String
    
    Public ShipAddress As String
    
    Public ShipCity As String
    
    Public ShipRegion As String
    
    Public ShipPostalCode As String
    
    Public ShipCountry As String
    
    ''' <summary>
    ''' Serialized as a wrapper element with one OrderDetail child per entry. Nothing omits the
    ''' wrapper, while an empty array writes an empty one.
    ''' </summary>
    Public OrderDetails() As OrderDetail
End Class

''' <summary>
''' One line of an order, serialized in the same namespace as Order. Each line carries its own
''' OrderID, separate from the parent Order's field.
''' </summary>
<System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://miralix.ws/orders/ordersms7")>  _
Public Class OrderDetail
    
    Public OrderID As Integer
    
    Public ProductID As Integer
    
    Public UnitPrice As Decimal
    
    ''' <summary>
    ''' Short limits the quantity to -32768 through 32767, so a larger value in a reply fails to
    ''' deserialize.
    ''' </summary>
    Public Quantity As Short
    
    ''' <summary>
    ''' No range is set here, so the scale of the discount value is decided by the service.
    ''' </summary>
    Public Discount As Decimal
End Class
