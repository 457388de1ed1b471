' Calls a remote SOAP service that looks up an order by its integer ID, exposing each of its two
' operations as a blocking call plus a Begin/End asynchronous pair built on
' SoapHttpClientProtocol. DatasetNested answers with a DataSet and an extra integer, while
' XMLObjectsNested answers with a mixed array whose element types are chosen by the XML element
' names declared on its return value. SqlMessage is the shape the serializer fills for message
' elements in that array; its IsNested attribute is written only when IsNestedSpecified is true.
' Each End method must receive the IAsyncResult returned by its own Begin method.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

'''<remarks/>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="SXSBinding", [Namespace]:="http://orders-server.example/NWOrdersWS/NWOrdersWS"),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class NWOrdersWS
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

    '''<remarks/>
    Public Sub New()
        ' The base constructor sets up the protocol state before the endpoint is assigned.
        MyBase.New()
        ' Default endpoint; callers can reassign Url after construction to send requests to
        ' another server.
        Me.Url = "http://orders-server.example/NWOrdersWS/NWOrdersWS"
    End Sub

    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://orders-server.example/NWOrdersWS/NWOrdersWS/DatasetNested", RequestNamespace:="http://orders-server.example/NWOrdersWS/NWOrdersWS", ResponseNamespace:="http://orders-server.example/NWOrdersWS/NWOrdersWS", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function DatasetNested(ByVal OrderID As Integer, ByRef returnValue As Integer) As DataSet
        ' Invoke sends the order ID as the only parameter and returns the response parts in order:
        ' the return value first, then any ByRef outputs.
        Dim results() As Object = Me.Invoke("DatasetNested", New Object() {OrderID})
        ' Index 1 holds the ByRef output, so it is copied to the caller before the DataSet at
        ' index 0 is returned.
        returnValue = CType(results(1), Integer)
        Return CType(results(0), DataSet)
    End Function

    '''<remarks/>
    Public Function BeginDatasetNested(ByVal OrderID As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' Starts the same request without blocking; pass the returned IAsyncResult to
        ' EndDatasetNested to read both results.
        Return Me.BeginInvoke("DatasetNested", New Object() {OrderID}, callback, asyncState)
    End Function

    '''<remarks/>
    Public Function EndDatasetNested(ByVal asyncResult As System.IAsyncResult, ByRef returnValue As Integer) As DataSet
        ' EndInvoke waits for the response and yields the same array layout as Invoke, so the
        ' indexing below mirrors the synchronous method.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        ' As in the synchronous call, the integer output comes from index 1.
        returnValue = CType(results(1), Integer)
        Return CType(results(0), DataSet)
    End Function

    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://orders-server.example/NWOrdersWS/NWOrdersWS/XMLObjectsNested", RequestNamespace:="http://orders-server.example/NWOrdersWS/NWOrdersWS", ResponseNamespace:="http://orders-server.example/NWOrdersWS/NWOrdersWS", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function XMLObjectsNested(ByVal OrderID As Integer) As <System.Xml.Serialization.XmlArrayItemAttribute(GetType(SqlMessage), [Namespace]:="http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types/SqlResultStream", IsNullable:=False), System.Xml.Serialization.XmlArrayItemAttribute("SqlRowSet", GetType(DataSet), [Namespace]:="http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types/SqlResultStream", IsNullable:=False), System.Xml.Serialization.XmlArrayItemAttribute("SqlResultCode", GetType(Integer), [Namespace]:="http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types/SqlResultStream", IsNullable:=False), System.Xml.Serialization.XmlArrayItemAttribute("SqlXml", GetType(System.Xml.XmlNode), [Namespace]:="http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types/SqlResultStream", IsNullable:=False)> Object()
        ' Same request shape as DatasetNested, but the response has no ByRef outputs.
        Dim results() As Object = Me.Invoke("XMLObjectsNested", New Object() {OrderID})
        ' Each element may be a SqlMessage, a DataSet, an Integer result code or an XmlNode, so
        ' callers must check its type before use.
        Return CType(results(0), Object())
    End Function

    '''<remarks/>
    Public Function BeginXMLObjectsNested(ByVal OrderID As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' Starts the request without blocking; finish it with EndXMLObjectsNested.
        Return Me.BeginInvoke("XMLObjectsNested", New Object() {OrderID}, callback, asyncState)
    End Function

    '''<remarks/>
    Public Function EndXMLObjectsNested(ByVal asyncResult As System.IAsyncResult) As Object()
        ' Only index 0 is read because this operation returns a single value.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0), Object())
    End Function
End Class

'''<remarks/>
<System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types/SqlMessage")>  _
Public Class SqlMessage

    '''<remarks/>
    Public [Class] As Integer

    '''<remarks/>
    Public LineNumber As Integer

    '''<remarks/>
    Public Message As String

    '''<remarks/>
    Public Number As Integer

    '''<remarks/>
    Public Procedure As String

    '''<remarks/>
    Public Server As String

    '''<remarks/>
    Public Source As String

    '''<remarks/>
    Public State As Integer

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute([Namespace]:="http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types")>  _
    Public IsNested As Boolean

    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public IsNestedSpecified As Boolean
End Class
