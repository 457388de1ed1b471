' Calls two remote SOAP operations for a given order ID, synchronously or through Begin/End pairs,
' and maps the responses back to .NET types. NWOrdersWS inherits the HTTP transport and XML
' serialization from SoapHttpClientProtocol; each method passes its operation name and arguments
' to the base class and casts the returned object array. DatasetNested yields a DataSet plus an
' Integer output, while XMLObjectsNested yields a mixed array whose message entries become
' SqlMessage objects.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


'''<remarks/>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="SXSBinding", [Namespace]:="http://orders-server.example/NWOrdersWS/NWOrdersWS")>  _
Public Class NWOrdersWS
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
    
    '''<remarks/>
    Public Sub New()
        MyBase.New
        ' Default endpoint for every call; callers can overwrite Url after construction to target
        ' another server.
        Me.Url = "http://orders-server.example/NWOrdersWS/NWOrdersWS"
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://orders-server.example/NWOrdersWS/NWOrdersWS/DatasetNested", RequestNamespace:="http://orders-server.example/NWOrdersWS/NWOrdersWS", ResponseNamespace:="http://orders-server.example/NWOrdersWS/NWOrdersWS", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
    Public Function DatasetNested(ByVal OrderID As Integer, ByRef returnValue As Integer) As System.Data.DataSet
        ' Invoke looks up this method's SOAP attribute by name, sends OrderID as the request body
        ' and returns the response parts in order.
        Dim results() As Object = Me.Invoke("DatasetNested", New Object() {OrderID})
        ' The second response part becomes the ByRef output; CType throws if it is missing or not
        ' convertible to Integer.
        returnValue = CType(results(1),Integer)
        Return CType(results(0),System.Data.DataSet)
    End Function
    
    '''<remarks/>
    Public Function BeginDatasetNested(ByVal OrderID As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' Starts the same request without blocking; the IAsyncResult given to the callback must be
        ' passed to EndDatasetNested to get the results.
        Return Me.BeginInvoke("DatasetNested", New Object() {OrderID}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndDatasetNested(ByVal asyncResult As System.IAsyncResult, ByRef returnValue As Integer) As System.Data.DataSet
        ' EndInvoke waits for completion and rethrows any SOAP fault or transport error raised
        ' during the call.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        ' Same ordering as the synchronous call: index 1 is the output value and index 0 the
        ' DataSet.
        returnValue = CType(results(1),Integer)
        Return CType(results(0),System.Data.DataSet)
    End Function
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://orders-server.example/NWOrdersWS/NWOrdersWS/XMLObjectsNested", RequestNamespace:="http://orders-server.example/NWOrdersWS/NWOrdersWS", ResponseNamespace:="http://orders-server.example/NWOrdersWS/NWOrdersWS", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
    Public Function XMLObjectsNested(ByVal OrderID As Integer) As <System.Xml.Serialization.XmlArrayItemAttribute(GetType(SqlMessage), [Namespace]:="http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types/SqlResultStream", IsNullable:=false), System.Xml.Serialization.XmlArrayItemAttribute("SqlXml", GetType(System.Xml.XmlNode), [Namespace]:="http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types/SqlResultStream", IsNullable:=false), System.Xml.Serialization.XmlArrayItemAttribute("SqlRowSet", GetType(System.Data.DataSet), [Namespace]:="http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types/SqlResultStream", IsNullable:=false), System.Xml.Serialization.XmlArrayItemAttribute("SqlResultCode", GetType(Integer), [Namespace]:="http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types/SqlResultStream", IsNullable:=false)> Object()
        Dim results() As Object = Me.Invoke("XMLObjectsNested", New Object() {OrderID})
        ' Element types vary by XML element name: SqlRowSet becomes DataSet, SqlXml an XmlNode,
        ' SqlResultCode an Integer, and message elements SqlMessage, so callers must test each
        ' element's type.
        Return CType(results(0),Object())
    End Function
    
    '''<remarks/>
    Public Function BeginXMLObjectsNested(ByVal OrderID As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' The asynchronous start takes only OrderID, because this operation returns no output
        ' value besides the array.
        Return Me.BeginInvoke("XMLObjectsNested", New Object() {OrderID}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndXMLObjectsNested(ByVal asyncResult As System.IAsyncResult) As Object()
        Dim results() As Object = Me.EndInvoke(asyncResult)
        ' The cast fails if the response has no array part, mirroring the synchronous version.
        Return CType(results(0),Object())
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
