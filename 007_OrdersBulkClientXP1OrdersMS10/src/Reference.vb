' Calls a remote SOAP order service from client code and carries order data to and from it as XML.
' The OrdersMS10 class exposes each server operation in two ways: a synchronous method that blocks
' on Invoke, and a Begin/End pair that runs the same request asynchronously. All of these share
' the instance's Url and other protocol settings. Order and OrderDetail hold only public fields,
' which the XML serializer writes into requests and reads back out of responses; an Order nests
' its detail lines as an array. An asynchronous call is finished only when its End method is given
' the IAsyncResult that the matching Begin method returned.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


''' <summary>
''' The binding namespace here is repeated as the request and response namespace of every operation
''' below, so a change must be made in all places at once. DebuggerStepThrough makes the debugger
''' step over these methods rather than into them.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="OrdersMS10Soap", [Namespace]:="http://miralix.ws/orders/ordersms10")>  _
Public Class OrdersMS10
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
    
    ''' <summary>
    ''' Sets a fixed default endpoint. Callers may assign Url afterwards to reach another server,
    ''' because each request goes to whatever Url holds when the call is made.
    ''' </summary>
    Public Sub New()
        MyBase.New
        Me.Url = "http://miralix-xp1/OrdersWS/OrdersMS10.asmx"
    End Sub
    
    ''' <summary>
    ''' The message is document/literal with wrapped parameters: the request is an element named
    ''' after the operation, holding one child element per parameter, named after the VB parameter.
    ''' Renaming intOrderID therefore changes the XML the server receives. The first string is sent
    ''' as the SOAPAction header.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://miralix.ws/orders/ordersms10/GetOrderParam", RequestNamespace:="http://miralix.ws/orders/ordersms10", ResponseNamespace:="http://miralix.ws/orders/ordersms10", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function GetOrderParam(ByVal intOrderID As Integer) As Order
        ' Invoke finds this method's SOAP attribute by the name passed here, so the string must
        ' stay equal to the function name. The call blocks until the response arrives and raises a
        ' SoapException when the server returns a fault.
        Dim results() As Object = Me.Invoke("GetOrderParam", New Object() {intOrderID})
        ' Element 0 of the results array holds the operation's return value, already deserialized
        ' into an Order.
        Return CType(results(0),Order)
    End Function
    
    ''' <summary>
    ''' This method has no SOAP attribute of its own, because BeginInvoke looks up the synchronous
    ''' GetOrderParam by name and uses that method's attribute. It returns at once; the callback
    ''' runs when the response arrives, and asyncState can be read back from the IAsyncResult.
    ''' </summary>
    Public Function BeginGetOrderParam(ByVal intOrderID As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("GetOrderParam", New Object() {intOrderID}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' Blocks if the request has not finished yet, and rethrows any fault or transport error raised
    ''' during the asynchronous call.
    ''' </summary>
    Public Function EndGetOrderParam(ByVal asyncResult As System.IAsyncResult) As Order
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),Order)
    End Function
    
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://miralix.ws/orders/ordersms10/UpdateOrderParam", RequestNamespace:="http://miralix.ws/orders/ordersms10", ResponseNamespace:="http://miralix.ws/orders/ordersms10", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function UpdateOrderParam(ByVal objOrder As Order) As Integer
        ' The whole Order, including its OrderDetails array, is serialized as the single wrapped
        ' parameter objOrder.
        Dim results() As Object = Me.Invoke("UpdateOrderParam", New Object() {objOrder})
        ' The returned Integer is unboxed from results(0); its meaning is set by the server, not
        ' by this client.
        Return CType(results(0),Integer)
    End Function
    
    Public Function BeginUpdateOrderParam(ByVal objOrder As Order, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("UpdateOrderParam", New Object() {objOrder}, callback, asyncState)
    End Function
    
    Public Function EndUpdateOrderParam(ByVal asyncResult As System.IAsyncResult) As Integer
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),Integer)
    End Function
    
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://miralix.ws/orders/ordersms10/InsertOrderParam", RequestNamespace:="http://miralix.ws/orders/ordersms10", ResponseNamespace:="http://miralix.ws/orders/ordersms10", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function InsertOrderParam(ByVal objOrder As Order) As Integer
        ' Same request shape as UpdateOrderParam, with a different operation name and SOAPAction.
        Dim results() As Object = Me.Invoke("InsertOrderParam", New Object() {objOrder})
        Return CType(results(0),Integer)
    End Function
    
    Public Function BeginInsertOrderParam(ByVal objOrder As Order, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' Like the other Begin methods, this depends on the name string matching a synchronous
        ' method that carries the SOAP attribute.
        Return Me.BeginInvoke("InsertOrderParam", New Object() {objOrder}, callback, asyncState)
    End Function
    
    Public Function EndInsertOrderParam(ByVal asyncResult As System.IAsyncResult) As Integer
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),Integer)
    End Function
    
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://miralix.ws/orders/ordersms10/GetOrderSP", RequestNamespace:="http://miralix.ws/orders/ordersms10", ResponseNamespace:="http://miralix.ws/orders/ordersms10", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function GetOrderSP(ByVal intOrderID As Integer) As Order
        ' Has the same message shape as GetOrderParam, with the same parameter name and result
        ' type; only the operation name and SOAPAction differ.
        Dim results() As Object = Me.Invoke("GetOrderSP", New Object() {intOrderID})
        Return CType(results(0),Order)
    End Function
    
    Public Function BeginGetOrderSP(ByVal intOrderID As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("GetOrderSP", New Object() {intOrderID}, callback, asyncState)
    End Function
    
    Public Function EndGetOrderSP(ByVal asyncResult As System.IAsyncResult) As Order
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),Order)
    End Function
    
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://miralix.ws/orders/ordersms10/GetOrderSQL", RequestNamespace:="http://miralix.ws/orders/ordersms10", ResponseNamespace:="http://miralix.ws/orders/ordersms10", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function GetOrderSQL(ByVal intOrderID As Integer) As Order
        ' The same request and response shape as GetOrderSP, sent under its own operation name.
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
    
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://miralix.ws/orders/ordersms10/UpdateOrderSQL", RequestNamespace:="http://miralix.ws/orders/ordersms10", ResponseNamespace:="http://miralix.ws/orders/ordersms10", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function UpdateOrderSQL(ByVal objOrder As Order) As Integer
        ' Sends the full Order and returns the server's Integer, in the same way as
        ' UpdateOrderParam.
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
    
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://miralix.ws/orders/ordersms10/UpdateOrderSP", RequestNamespace:="http://miralix.ws/orders/ordersms10", ResponseNamespace:="http://miralix.ws/orders/ordersms10", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function UpdateOrderSP(ByVal objOrder As Order) As Integer
        ' The same as UpdateOrderSQL apart from the operation name, so callers can switch between
        ' the two without changing their data.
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
    
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://miralix.ws/orders/ordersms10/InsertOrderSQL", RequestNamespace:="http://miralix.ws/orders/ordersms10", ResponseNamespace:="http://miralix.ws/orders/ordersms10", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function InsertOrderSQL(ByVal objOrder As Order) As Integer
        ' The Order goes out in full, detail lines included, and the Integer answer is passed
        ' through unchanged.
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
    
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://miralix.ws/orders/ordersms10/InsertOrderSP", RequestNamespace:="http://miralix.ws/orders/ordersms10", ResponseNamespace:="http://miralix.ws/orders/ordersms10", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function InsertOrderSP(ByVal objOrder As Order) As Integer
        ' This is the same exchange as InsertOrderSQL under a different operation name.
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
    
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://miralix.ws/orders/ordersms10/DeleteOrderSQL", RequestNamespace:="http://miralix.ws/orders/ordersms10", ResponseNamespace:="http://miralix.ws/orders/ordersms10", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function DeleteOrderSQL(ByVal intOrderID As Integer) As Integer
        ' Sends only the order ID, not an Order, and returns the server's Integer.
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
    
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://miralix.ws/orders/ordersms10/DeleteOrderSP", RequestNamespace:="http://miralix.ws/orders/ordersms10", ResponseNamespace:="http://miralix.ws/orders/ordersms10", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function DeleteOrderSP(ByVal intOrderID As Integer) As Integer
        ' This call matches DeleteOrderSQL in shape and differs only in the operation name.
        Dim results() As Object = Me.Invoke("DeleteOrderSP", New Object() {intOrderID})
        Return CType(results(0),Integer)
    End Function
    
    Public Function BeginDeleteOrderSP(ByVal intOrderID As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("DeleteOrderSP", New Object() {intOrderID}, callback, asyncState)
    End Function
    
    Public Function EndDeleteOrderSP(ByVal asyncResult As System.IAsyncResult) As Integer
        ' Any error from the delete request surfaces here rather than in BeginDeleteOrderSP.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),Integer)
    End Function
End Class

''' <summary>
''' The XmlType namespace qualifies Order in the service's namespace. The serializer writes the
''' public fields below as child elements in declaration order.
''' </summary>
<System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://miralix.ws/orders/ordersms10")>  _
Public Class Order
    
    ''' <summary>
    ''' Integer is a value type, so OrderID is written into every request even when it is left at 0.
    ''' </summary>
    Public OrderID As Integer
    
    Public CustomerID As String
    
    Public EmployeeID As Integer
    
    ''' <summary>
    ''' Date fields are value types, so each is written into every request; a date that was never
    ''' set goes out as Date.MinValue.
    ''' </summary>
    Public OrderDate As Date
    
    Public RequiredDate As Date
    
    ''' <summary>
    ''' ShippedDate cannot be left out of a request, so there is no way here to send an order with
    ''' no ship date at all.
    ''' </summary>
    Public ShippedDate As Date
    
    Public ShipVia As Integer
    
    ''' <summary>
    ''' Decimal is written as an xsd:decimal, so freight amounts are kept without binary rounding.
    ''' </summary>
    Public Freight As Decimal
    
    ''' <summary>
    ''' String fields left as Nothing are omitted from the request XML. When a response lacks one of
    ''' these elements, the field stays Nothing.
    ''' </summary>
    Public ShipName As String
    
    Public ShipAddress As String
    
    Public ShipCity As String
    
    Public ShipRegion As String
    
    Public ShipPostalCode As String
    
    Public ShipCountry As String
    
    ''' <summary>
    ''' Serialized as a wrapper element holding one OrderDetail element per item; an array left as
    ''' Nothing omits the wrapper. The detail lines travel inside every call that sends or returns
    ''' an Order.
    ''' </summary>
    Public OrderDetails() As OrderDetail
End Class

''' <summary>
''' Each instance is one line of an order. Its OrderID is separate from the parent Order's OrderID,
''' and nothing in these classes keeps the two equal.
''' </summary>
<System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://miralix.ws/orders/ordersms10")>  _
Public Class OrderDetail
    
    Public OrderID As Integer
    
    Public ProductID As Integer
    
    Public UnitPrice As Decimal
    
    ''' <summary>
    ''' Short limits Quantity to the range -32768 to 32767, and a larger value in a response makes
    ''' deserialization fail.
    ''' </summary>
    Public Quantity As Short
    
    ''' <summary>
    ''' Discount is a Decimal like UnitPrice, so whatever scale the server sends is kept exactly.
    ''' </summary>
    Public Discount As Decimal
End Class
