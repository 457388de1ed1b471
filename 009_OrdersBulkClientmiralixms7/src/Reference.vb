' Sends an order ID to a SOAP endpoint and returns the reply in one of two forms: a DataSet with
' an integer return code, or a mixed array of result items. Each operation has a blocking form and
' a Begin/End pair. The Begin call returns an IAsyncResult, which must be passed to the matching
' End call to collect the same results. SqlMessage is the type that message items in the mixed
' array deserialize into. Its IsNestedSpecified field records whether the IsNested attribute was
' present.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


''' <summary>
''' DebuggerStepThrough makes the debugger step over these members. The binding namespace here is
''' the same one each operation uses as its request and response namespace.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="SXSBinding", [Namespace]:="http://sqlhost.example/NWOrdersMS10/NWOrdersMS10")>  _
Public Class NWOrdersMS10
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
    
    '''<remarks/>
    Public Sub New()
        MyBase.New
        ' This is only the default endpoint. Every call below posts to whatever Url holds at call
        ' time, so Url can be reassigned after construction to reach another server.
        Me.Url = "http://sqlhost.example/NWOrdersMS10/NWOrdersMS10"
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://sqlhost.example/NWOrdersMS10/NWOrdersMS10/DatasetNested", RequestNamespace:="http://sqlhost.example/NWOrdersMS10/NWOrdersMS10", ResponseNamespace:="http://sqlhost.example/NWOrdersMS10/NWOrdersMS10", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function DatasetNested(ByVal OrderID As Integer, ByRef returnValue As Integer) As DataSet
        ' Invoke wraps OrderID in a literal request and returns an array. Its first element is the
        ' function result and later elements are the ByRef values in declared order.
        Dim results() As Object = Me.Invoke("DatasetNested", New Object() {OrderID})
        ' Index 1 holds the ByRef returnValue and is assigned before the DataSet is returned.
        returnValue = CType(results(1),Integer)
        Return CType(results(0),DataSet)
    End Function
    
    '''<remarks/>
    Public Function BeginDatasetNested(ByVal OrderID As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' Starts the same request without blocking. The callback runs when the reply arrives, and
        ' asyncState is carried back through the IAsyncResult.
        Return Me.BeginInvoke("DatasetNested", New Object() {OrderID}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndDatasetNested(ByVal asyncResult As System.IAsyncResult, ByRef returnValue As Integer) As DataSet
        ' Blocks until the call started by BeginDatasetNested completes, then unpacks the array
        ' exactly as the synchronous method does.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        returnValue = CType(results(1),Integer)
        Return CType(results(0),DataSet)
    End Function
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://sqlhost.example/NWOrdersMS10/NWOrdersMS10/XMLObjectsNested", RequestNamespace:="http://sqlhost.example/NWOrdersMS10/NWOrdersMS10", ResponseNamespace:="http://sqlhost.example/NWOrdersMS10/NWOrdersMS10", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function XMLObjectsNested(ByVal OrderID As Integer) As <System.Xml.Serialization.XmlArrayItemAttribute(GetType(SqlMessage), [Namespace]:="http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types/SqlResultStream", IsNullable:=false), System.Xml.Serialization.XmlArrayItemAttribute("SqlRowSet", GetType(System.Data.DataSet), [Namespace]:="http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types/SqlResultStream", IsNullable:=false), System.Xml.Serialization.XmlArrayItemAttribute("SqlResultCode", GetType(Integer), [Namespace]:="http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types/SqlResultStream", IsNullable:=false), System.Xml.Serialization.XmlArrayItemAttribute("SqlXml", GetType(System.Xml.XmlNode), [Namespace]:="http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types/SqlResultStream", IsNullable:=false)> Object()
        ' The reply may mix SqlMessage, DataSet (SqlRowSet), Integer (SqlResultCode) and XmlNode
        ' (SqlXml) items, as mapped by the return attributes, so callers must test each item's
        ' type.
        Dim results() As Object = Me.Invoke("XMLObjectsNested", New Object() {OrderID})
        ' Only element 0 is read because this operation has no ByRef parameters.
        Return CType(results(0),Object())
    End Function
    
    '''<remarks/>
    Public Function BeginXMLObjectsNested(ByVal OrderID As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' Non-blocking start of XMLObjectsNested; the IAsyncResult it returns is the handle for
        ' EndXMLObjectsNested.
        Return Me.BeginInvoke("XMLObjectsNested", New Object() {OrderID}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndXMLObjectsNested(ByVal asyncResult As System.IAsyncResult) As Object()
        ' Must receive the IAsyncResult from BeginXMLObjectsNested. Its element 0 is the same
        ' mixed array the synchronous call returns.
        Dim results() As Object = Me.EndInvoke(asyncResult)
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
