' Example: the orders client's seven web references in one pass, each call timed with HiResPerformanceTimer. Every
' proxy's Url points at the orders web services stand-in (stubs/OrdersService), whose address is the first argument.
Module Module1

    ''' <summary>
    ''' One timer serves every call; Timed starts and stops it around each, so the printed Elapsed
    ''' covers only that call.
    ''' </summary>
    Private ReadOnly Timer As New OrdersClientTS.HiResPerformanceTimer()

    Sub Main(ByVal args() As String)
        ' Without an argument the local port 8090 is used; a given address needs its trailing
        ' slash, since file names are appended directly.
        Dim address As String = If(args.Length > 0, args(0), "http://127.0.0.1:8090/")

        ' The trailing strings are the operation suffixes Orders cycles through; OrdersXP1 gets no
        ' Param form.
        Orders(New OrdersXP1.OrdersXP1() With {.Url = address & "OrdersXP1.asmx"}, "SP", "SQL")
        Orders(New XP1OrdersMS10.OrdersMS10() With {.Url = address & "OrdersMS10.asmx"}, "SP", "SQL", "Param")
        Orders(New XP1OrdersMS7.OrdersMS7() With {.Url = address & "OrdersMS7.asmx"}, "SP", "SQL", "Param")
        NWOrders(New MS10DiffGramMS7.NWOrdersMS7() With {.Url = address & "NWOrdersMS7.asmx"})
        NWOrders(New miralix_ms7.NWOrdersMS10() With {.Url = address & "NWOrdersMS10.asmx"})
        NWOrders(New DatasetMS7.NWOrdersWS() With {.Url = address & "NWOrdersWS.asmx"})
        NWOrders(New DatasetXP1.NWOrdersWS() With {.Url = address & "NWOrdersWSBare.asmx"})
    End Sub

    ' Insert a copy of order 10248, get it, update it, get it again and delete it, in each form. The three orders proxies
    ' have the same operations on their own Order types, so they are called late-bound.
    Private Sub Orders(ByVal proxy As Object, ByVal ParamArray forms() As String)
        Dim name As String = Label(proxy)
        ' Order 10248, fetched once through the async Begin/End pair, is the template inserted in
        ' every form.
        Dim order As Object = Timed(name & ".EndGetOrderSP", Function() proxy.EndGetOrderSP(proxy.BeginGetOrderSP(10248, Nothing, Nothing)))
        For Each form As String In forms
            ' The method name is built from the suffix, e.g. InsertOrder plus SQL calls
            ' InsertOrderSQL; the returned new id drives the later calls.
            Dim id As Integer = Timed(name & ".InsertOrder" & form, Function() CallByName(proxy, "InsertOrder" & form, CallType.Method, order))
            order = Timed(name & ".GetOrder" & form, Function() CallByName(proxy, "GetOrder" & form, CallType.Method, id))
            order.ShipCity = "Bern"
            Timed(name & ".UpdateOrder" & form, Function() CallByName(proxy, "UpdateOrder" & form, CallType.Method, order))
            order = Timed(name & ".GetOrder" & form, Function() CallByName(proxy, "GetOrder" & form, CallType.Method, id))
            ' There is no DeleteOrderParam.
            Dim deleteForm As String = If(form = "Param", "SQL", form)
            Timed(name & ".DeleteOrder" & deleteForm, Function() CallByName(proxy, "DeleteOrder" & deleteForm, CallType.Method, id))
        Next
    End Sub

    Private Sub NWOrders(ByVal proxy As Object)
        Dim name As String = Label(proxy)
        Dim returnValue As Integer = -1
        ' returnValue, preset to -1, is passed as the second argument and printed once the call
        ' returns.
        Timed(name & ".DatasetNested", Function() proxy.DatasetNested(10250, returnValue))
        Console.WriteLine("  returnValue = {0}", returnValue)
        Timed(name & ".XMLObjectsNested", Function() proxy.XMLObjectsNested(10250))
    End Sub

    Private Function Label(ByVal proxy As Object) As String
        ' Strips the root namespace, so OrdersBulkClient.OrdersXP1.OrdersXP1 prints as
        ' OrdersXP1.OrdersXP1; proxy types must sit under that namespace.
        Return proxy.GetType().FullName.Substring("OrdersBulkClient.".Length)
    End Function

    ''' <summary>
    ''' Times one call between Start and Stop, prints its name, seconds and a summary, and returns
    ''' the result for the caller's next step.
    ''' </summary>
    Private Function Timed(ByVal name As String, ByVal run As Func(Of Object)) As Object
        Timer.Start()
        Dim result As Object = run()
        Timer.Stop()
        ' Names fill 46 left-aligned columns; seconds take 10 right-aligned columns with six
        ' decimals.
        Console.WriteLine("{0,-46} {1,10:0.000000} s  {2}", name, Timer.Elapsed, Describe(result))
        Return result
    End Function

    Private Function Describe(ByVal result As Object) As String
        If result Is Nothing Then Return "nothing"
        If TypeOf result Is DataSet Then
            Return String.Join(", ", CType(result, DataSet).Tables.Cast(Of DataTable)().Select(Function(table) table.TableName & ": " & table.Rows.Count & " row(s)"))
        End If
        If TypeOf result Is Object() Then
            ' Array items are described recursively, each prefixed with its type name.
            Return String.Join("; ", CType(result, Object()).Select(Function(item) item.GetType().Name & " " & Describe(item)))
        End If
        If TypeOf result Is System.Xml.XmlNode Then Return result.OuterXml
        ' Order types from different proxies share only their simple name, so they are matched by
        ' name and read late-bound.
        If result.GetType().Name = "Order" Then
            Return String.Format("order {0} for {1} to {2}, {3} detail(s)", result.OrderID, result.CustomerID, result.ShipCity, result.OrderDetails.Length)
        End If
        If result.GetType().Name = "SqlMessage" Then Return result.Message
        Return result.ToString()
    End Function

End Module
