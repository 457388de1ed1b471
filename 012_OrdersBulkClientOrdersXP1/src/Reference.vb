' Client-side proxy for a SOAP web service that reads, inserts, updates and deletes orders.
' OrdersXP1 exposes each remote operation two ways: a blocking call through Invoke, and a
' Begin/End pair through BeginInvoke and EndInvoke. All of them share the one Url set in the
' constructor. Order and OrderDetail are plain field bags that XmlSerializer turns into and out of
' the literal XML bodies, so an Order passed to an insert or update travels with its nested
' OrderDetails array. Each End method must receive the IAsyncResult returned by its matching Begin
' method.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


''' <summary>
''' The binding name and namespace must match the service description. SoapHttpClientProtocol reads
''' the attributes on this class and its methods by reflection to build each request, so the
''' attributes, not the method bodies, decide what goes on the wire.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="OrdersXP1Soap", [Namespace]:="http://orders.example/orders/ordersxp1")>  _
Public Class OrdersXP1
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
    
    Public Sub New()
        MyBase.New
        ' This is only the default endpoint. Callers that target another server assign Url after
        ' construction, and the value is held per instance, so each proxy object can point
        ' somewhere different.
        Me.Url = "http://localhost/OrdersWS/OrdersXP1.asmx"
    End Sub
    
    ''' <summary>
    ''' Document/literal wrapped style: the request element is named after the operation and holds
    ''' one child per parameter, here intOrderID, in the given namespace. The first argument is the
    ''' SOAPAction header value the service dispatches on.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://orders.example/orders/ordersxp1/GetOrderSP", RequestNamespace:="http://orders.example/orders/ordersxp1", ResponseNamespace:="http://orders.example/orders/ordersxp1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function GetOrderSP(ByVal intOrderID As Integer) As Order
        ' Invoke finds this method's attribute through the string name, so the string must equal
        ' the method name. It posts the request, throws SoapException on a fault, and returns the
        ' response values with the return value at index 0.
        Dim results() As Object = Me.Invoke("GetOrderSP", New Object() {intOrderID})
        ' If the response carries no order element, results(0) is Nothing and the caller gets
        ' Nothing, so callers should test before reading fields.
        Return CType(results(0),Order)
    End Function
    
    Public Function BeginGetOrderSP(ByVal intOrderID As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' BeginInvoke looks up the metadata of the synchronous GetOrderSP by the same name, so
        ' renaming that method breaks this one too. The callback runs when the response arrives,
        ' and asyncState is handed back through the IAsyncResult.
        Return Me.BeginInvoke("GetOrderSP", New Object() {intOrderID}, callback, asyncState)
    End Function
    
    Public Function EndGetOrderSP(ByVal asyncResult As System.IAsyncResult) As Order
        ' EndInvoke blocks until the call completes and rethrows any fault or transport error here
        ' rather than in the Begin method.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),Order)
    End Function
    
    ''' <summary>
    ''' This has the same shape as GetOrderSP but is a separate operation with its own SOAPAction,
    ''' and any difference between the two lies on the service side.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://orders.example/orders/ordersxp1/GetOrderSQL", RequestNamespace:="http://orders.example/orders/ordersxp1", ResponseNamespace:="http://orders.example/orders/ordersxp1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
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
    
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://orders.example/orders/ordersxp1/UpdateOrderSQL", RequestNamespace:="http://orders.example/orders/ordersxp1", ResponseNamespace:="http://orders.example/orders/ordersxp1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function UpdateOrderSQL(ByVal objOrder As Order) As Integer
        ' The whole Order, including OrderDetails, is serialized into the request body. Fields
        ' left at their defaults are still sent; for example, an unset ShippedDate goes out as the
        ' minimum Date value.
        Dim results() As Object = Me.Invoke("UpdateOrderSQL", New Object() {objOrder})
        ' CType of Nothing to Integer yields 0, so an empty response reads as 0 rather than
        ' raising an error. The meaning of the returned number is set by the service.
        Return CType(results(0),Integer)
    End Function
    
    Public Function BeginUpdateOrderSQL(ByVal objOrder As Order, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("UpdateOrderSQL", New Object() {objOrder}, callback, asyncState)
    End Function
    
    Public Function EndUpdateOrderSQL(ByVal asyncResult As System.IAsyncResult) As Integer
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),Integer)
    End Function
    
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://orders.example/orders/ordersxp1/UpdateOrderSP", RequestNamespace:="http://orders.example/orders/ordersxp1", ResponseNamespace:="http://orders.example/orders/ordersxp1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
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
    
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://orders.example/orders/ordersxp1/InsertOrderSQL", RequestNamespace:="http://orders.example/orders/ordersxp1", ResponseNamespace:="http://orders.example/orders/ordersxp1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function InsertOrderSQL(ByVal objOrder As Order) As Integer
        ' This uses the same request shape as UpdateOrderSQL. OrderID is sent even when it is 0,
        ' because Integer fields are always serialized.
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
    
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://orders.example/orders/ordersxp1/InsertOrderSP", RequestNamespace:="http://orders.example/orders/ordersxp1", ResponseNamespace:="http://orders.example/orders/ordersxp1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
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
    
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://orders.example/orders/ordersxp1/DeleteOrderSQL", RequestNamespace:="http://orders.example/orders/ordersxp1", ResponseNamespace:="http://orders.example/orders/ordersxp1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function DeleteOrderSQL(ByVal intOrderID As Integer) As Integer
        ' Only the key is sent, and OrderDetails are not part of this request.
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
    
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://orders.example/orders/ordersxp1/DeleteOrderSP", RequestNamespace:="http://orders.example/orders/ordersxp1", ResponseNamespace:="http://orders.example/orders/ordersxp1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function DeleteOrderSP(ByVal intOrderID As Integer) As Integer
        Dim results() As Object = Me.Invoke("DeleteOrderSP", New Object() {intOrderID})
        Return CType(results(0),Integer)
    End Function
    
    Public Function BeginDeleteOrderSP(ByVal intOrderID As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("DeleteOrderSP", New Object() {intOrderID}, callback, asyncState)
    End Function
    
    Public Function EndDeleteOrderSP(ByVal asyncResult As System.IAsyncResult) As Integer
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),Integer)
    End Function
End Class

''' <summary>
''' XmlSerializer writes public fields as child elements in declaration order, so reordering or
''' renaming fields changes the XML the service receives.
''' </summary>
<System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://orders.example/orders/ordersxp1")>  _
Public Class Order
    
    Public OrderID As Integer
    
    Public CustomerID As String
    
    Public EmployeeID As Integer
    
    Public OrderDate As Date
    
    Public RequiredDate As Date
    
    ''' <summary>
    ''' Date cannot hold Nothing. A missing element deserializes to Date.MinValue (1/1/0001), so an
    ''' absent value cannot be told apart from a real 1/1/0001 date.
    ''' </summary>
    Public ShippedDate As Date
    
    Public ShipVia As Integer
    
    ''' <summary>
    ''' Decimal keeps the amount exact in base ten, so a value like 32.38 round-trips without binary
    ''' rounding.
    ''' </summary>
    Public Freight As Decimal
    
    Public ShipName As String
    
    Public ShipAddress As String
    
    Public ShipCity As String
    
    Public ShipRegion As String
    
    Public ShipPostalCode As String
    
    Public ShipCountry As String
    
    ''' <summary>
    ''' There is no initializer, so a newly constructed Order has Nothing here and loops over it
    ''' need a Nothing check. Each item is written as an OrderDetail element nested inside the
    ''' order.
    ''' </summary>
    Public OrderDetails() As OrderDetail
End Class

<System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://orders.example/orders/ordersxp1")>  _
Public Class OrderDetail
    
    ''' <summary>
    ''' This repeats the parent order's key, but nothing here keeps it equal to Order.OrderID, so
    ''' callers must set both.
    ''' </summary>
    Public OrderID As Integer
    
    Public ProductID As Integer
    
    Public UnitPrice As Decimal
    
    ''' <summary>
    ''' Short limits the quantity to -32768 through 32767. Under Option Strict Off, assigning a
    ''' larger Integer converts implicitly and throws OverflowException at run time, for example
    ''' when 40000 is assigned.
    ''' </summary>
    Public Quantity As Short
    
    Public Discount As Decimal
End Class
