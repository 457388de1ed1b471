' A SOAP client proxy that fetches data for one order ID from a remote web service, either as a
' DataSet or as a mixed array of result items. Each operation wraps the order ID in a one-element
' argument array and passes it to the base protocol's Invoke, or to BeginInvoke for the
' asynchronous form, then casts the response parts back out by position. Each Begin call must be
' paired with its End call on the same IAsyncResult to get the results. SqlMessage describes one
' kind of item the array operation can return.
Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

<System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Web.Services.WebServiceBindingAttribute(Name:="SXSBinding", [Namespace]:="http://orders-sql.example/NWOrdersMS7/NWOrdersMS7")> _
Public Class NWOrdersMS7
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

    Public Sub New()
        MyBase.New()
        ' Sets the default endpoint; callers can change Url after construction and before any
        ' call.
        Me.Url = "http://orders-sql.example/NWOrdersMS7/NWOrdersMS7"
    End Sub

    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://orders-sql.example/NWOrdersMS7/NWOrdersMS7/DatasetNested", RequestNamespace:="http://orders-sql.example/NWOrdersMS7/NWOrdersMS7", ResponseNamespace:="http://orders-sql.example/NWOrdersMS7/NWOrdersMS7", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
    Public Function DatasetNested(ByVal OrderID As Integer, ByRef returnValue As Integer) As System.Data.DataSet
        ' Invoke returns the response parts in order: element 0 is the method's return value and
        ' element 1 is the ByRef returnValue output.
        Dim results() As Object = Me.Invoke("DatasetNested", New Object() {OrderID})
        ' returnValue is assigned before the DataSet is returned, so it is only set when the call
        ' succeeds.
        returnValue = CType(results(1), Integer)
        Return CType(results(0), System.Data.DataSet)
    End Function

    ''' <summary>
    ''' Sends the same request without blocking; the DataSet and returnValue can only be collected
    ''' through EndDatasetNested.
    ''' </summary>
    Public Function BeginDatasetNested(ByVal OrderID As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("DatasetNested", New Object() {OrderID}, callback, asyncState)
    End Function

    Public Function EndDatasetNested(ByVal asyncResult As System.IAsyncResult, ByRef returnValue As Integer) As System.Data.DataSet
        ' EndInvoke waits for the response if it has not arrived yet and rethrows any fault raised
        ' by the call.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        returnValue = CType(results(1), Integer)
        Return CType(results(0), System.Data.DataSet)
    End Function

    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://orders-sql.example/NWOrdersMS7/NWOrdersMS7/XMLObjectsNested", RequestNamespace:="http://orders-sql.example/NWOrdersMS7/NWOrdersMS7", ResponseNamespace:="http://orders-sql.example/NWOrdersMS7/NWOrdersMS7", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
    Public Function XMLObjectsNested(ByVal OrderID As Integer) As <System.Xml.Serialization.XmlArrayItemAttribute(GetType(SqlMessage), [Namespace]:="http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types/SqlResultStream", IsNullable:=False), System.Xml.Serialization.XmlArrayItemAttribute("SqlRowSet", GetType(System.Data.DataSet), [Namespace]:="http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types/SqlResultStream", IsNullable:=False), System.Xml.Serialization.XmlArrayItemAttribute("SqlResultCode", GetType(Integer), [Namespace]:="http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types/SqlResultStream", IsNullable:=False), System.Xml.Serialization.XmlArrayItemAttribute("SqlXml", GetType(System.Xml.XmlNode), [Namespace]:="http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types/SqlResultStream", IsNullable:=False)> Object()
        ' Each element of the returned array may be a SqlMessage, a DataSet from a SqlRowSet
        ' element, an Integer result code or an XmlNode, per the XmlArrayItem mappings, so callers
        ' must check each element's type.
        Dim results() As Object = Me.Invoke("XMLObjectsNested", New Object() {OrderID})
        Return CType(results(0), Object())
    End Function

    Public Function BeginXMLObjectsNested(ByVal OrderID As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("XMLObjectsNested", New Object() {OrderID}, callback, asyncState)
    End Function

    Public Function EndXMLObjectsNested(ByVal asyncResult As System.IAsyncResult) As Object()
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0), Object())
    End Function
End Class

<System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types/SqlMessage")> _
Public Class SqlMessage

    ''' <summary>
    ''' Brackets are needed because Class is a reserved word in Visual Basic.
    ''' </summary>
    Public [Class] As Integer

    Public LineNumber As Integer

    Public Message As String

    Public Number As Integer

    Public Procedure As String

    Public Server As String

    Public Source As String

    Public State As Integer

    <System.Xml.Serialization.XmlAttributeAttribute([Namespace]:="http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types")> _
    Public IsNested As Boolean

    ''' <summary>
    ''' By XmlSerializer convention, IsNested is written only when this flag is True, and the flag
    ''' is set when the attribute is present on input.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public IsNestedSpecified As Boolean
End Class
