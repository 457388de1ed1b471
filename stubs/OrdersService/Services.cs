// Stand-in for the orders web services that the proxies of 003, 004, 007, 008, 009, 010 and 012 call: one [WebService]
// class an address (the .asmx files), each in its proxy's binding namespace and parameter style, all on one store of
// orders and their details (OrderStore), seeded from orders.xml. Program.cs hosts them.
using System;
using System.Data;
using System.IO;
using System.Web;
using System.Web.Services;
using System.Web.Services.Protocols;
using System.Xml;
using System.Xml.Serialization;

public class Order
{
	public int OrderID;
	public string CustomerID;
	public int EmployeeID;
	public DateTime OrderDate;
	public DateTime RequiredDate;
	public DateTime ShippedDate;
	public int ShipVia;
	public decimal Freight;
	public string ShipName;
	public string ShipAddress;
	public string ShipCity;
	public string ShipRegion;
	public string ShipPostalCode;
	public string ShipCountry;
	public OrderDetail[] OrderDetails;
}

public class OrderDetail
{
	public int OrderID;
	public int ProductID;
	public decimal UnitPrice;
	public short Quantity;
	public decimal Discount;
}

// The real services reach the same data through stored procedures (SP), SQL text (SQL) and parameterized SQL (Param).
public class OrdersService : WebService
{
	[WebMethod] public Order GetOrderSP(int intOrderID) { return OrderStore.Get(intOrderID); }
	[WebMethod] public Order GetOrderSQL(int intOrderID) { return OrderStore.Get(intOrderID); }
	[WebMethod] public Order GetOrderParam(int intOrderID) { return OrderStore.Get(intOrderID); }
	[WebMethod] public int InsertOrderSP(Order objOrder) { return OrderStore.Insert(objOrder); }
	[WebMethod] public int InsertOrderSQL(Order objOrder) { return OrderStore.Insert(objOrder); }
	[WebMethod] public int InsertOrderParam(Order objOrder) { return OrderStore.Insert(objOrder); }
	[WebMethod] public int UpdateOrderSP(Order objOrder) { return OrderStore.Update(objOrder); }
	[WebMethod] public int UpdateOrderSQL(Order objOrder) { return OrderStore.Update(objOrder); }
	[WebMethod] public int UpdateOrderParam(Order objOrder) { return OrderStore.Update(objOrder); }
	[WebMethod] public int DeleteOrderSP(int intOrderID) { return OrderStore.Delete(intOrderID); }
	[WebMethod] public int DeleteOrderSQL(int intOrderID) { return OrderStore.Delete(intOrderID); }
}

[WebService(Namespace = "http://orders.example/orders/ordersxp1")] public class OrdersXP1 : OrdersService { }
[WebService(Namespace = "http://miralix.ws/orders/ordersms10")] public class OrdersMS10 : OrdersService { }
[WebService(Namespace = "http://miralix.ws/orders/ordersms7")] public class OrdersMS7 : OrdersService { }

public class NWOrdersService : WebService
{
	protected const string ResultStream = "http://schemas.microsoft.com/SQLServer/2001/12/SOAP/types/SqlResultStream";

	// returnValue is the procedure's return code.
	[WebMethod]
	public virtual DataSet DatasetNested(int OrderID, out int returnValue)
	{
		returnValue = 0;
		return OrderStore.Nested(OrderID);
	}

	// The order with its details as nested XML, then the result code.
	[WebMethod]
	[return: XmlArrayItem("SqlXml", typeof(XmlNode), Namespace = ResultStream, IsNullable = false)]
	[return: XmlArrayItem("SqlResultCode", typeof(int), Namespace = ResultStream, IsNullable = false)]
	public virtual object[] XMLObjectsNested(int OrderID)
	{
		XmlDocument document = new XmlDocument();
		document.LoadXml(OrderStore.Nested(OrderID).GetXml());
		return document.DocumentElement.HasChildNodes ? new object[] { document.DocumentElement.FirstChild, 0 } : new object[] { 0 };
	}
}

[WebService(Namespace = "http://orders-sql.example/NWOrdersMS7/NWOrdersMS7")] public class NWOrdersMS7 : NWOrdersService { }
[WebService(Namespace = "http://sqlhost.example/NWOrdersMS10/NWOrdersMS10")] public class NWOrdersMS10 : NWOrdersService { }
[WebService(Namespace = "http://orders-server.example/NWOrdersWS/NWOrdersWS")] public class NWOrdersWS : NWOrdersService { }
// Mono takes the parameter style from the class that declares a method, so the Bare address declares them again.
[WebService(Namespace = "http://orders-server.example/NWOrdersWS/NWOrdersWS")]
[SoapDocumentService(ParameterStyle = SoapParameterStyle.Bare)]
public class NWOrdersWSBare : NWOrdersService
{
	[WebMethod]
	public override DataSet DatasetNested(int OrderID, out int returnValue) { return base.DatasetNested(OrderID, out returnValue); }

	[WebMethod]
	[return: XmlArrayItem("SqlXml", typeof(XmlNode), Namespace = ResultStream, IsNullable = false)]
	[return: XmlArrayItem("SqlResultCode", typeof(int), Namespace = ResultStream, IsNullable = false)]
	public override object[] XMLObjectsNested(int OrderID) { return base.XMLObjectsNested(OrderID); }
}

// Orders and OrderDetails tables, their columns named after the fields of Order and OrderDetail; details nested in orders.
public static class OrderStore
{
	static readonly DataSet Data = Load();

	static DataSet Load()
	{
		DataSet data = new DataSet("NewDataSet");
		DataTable orders = data.Tables.Add("Orders");
		foreach (System.Reflection.FieldInfo field in typeof(Order).GetFields())
			if (field.FieldType != typeof(OrderDetail[]))
				orders.Columns.Add(field.Name, field.FieldType);
		orders.PrimaryKey = new DataColumn[] { orders.Columns["OrderID"] };
		DataTable details = data.Tables.Add("OrderDetails");
		foreach (System.Reflection.FieldInfo field in typeof(OrderDetail).GetFields())
			details.Columns.Add(field.Name, field.FieldType);
		data.Relations.Add("Orders_OrderDetails", orders.Columns["OrderID"], details.Columns["OrderID"]).Nested = true;
		data.ReadXml(Path.Combine(HttpRuntime.AppDomainAppPath, "orders.xml"), XmlReadMode.IgnoreSchema);
		data.AcceptChanges();
		return data;
	}

	public static Order Get(int orderID)
	{
		lock (Data)
		{
			DataRow row = Data.Tables["Orders"].Rows.Find(orderID);
			if (row == null)
				return null;
			Order order = FromRow<Order>(row);
			order.OrderDetails = Array.ConvertAll(row.GetChildRows("Orders_OrderDetails"), FromRow<OrderDetail>);
			return order;
		}
	}

	// Stores the order and its details under a new OrderID, and answers that OrderID.
	public static int Insert(Order order)
	{
		lock (Data)
		{
			DataTable orders = Data.Tables["Orders"];
			order.OrderID = orders.Rows.Count == 0 ? 1 : (int)orders.Compute("MAX(OrderID)", "") + 1;
			Add(order);
			return order.OrderID;
		}
	}

	// Replaces the order and its details; answers the count of orders changed.
	public static int Update(Order order)
	{
		lock (Data)
		{
			if (Delete(order.OrderID) == 0)
				return 0;
			Add(order);
			return 1;
		}
	}

	// Removes the order and, through the relation, its details; answers the count of orders removed.
	public static int Delete(int orderID)
	{
		lock (Data)
		{
			DataRow row = Data.Tables["Orders"].Rows.Find(orderID);
			if (row == null)
				return 0;
			row.Delete();
			Data.AcceptChanges();
			return 1;
		}
	}

	// The order and its details as a DataSet of the two related tables; empty for an unknown OrderID.
	public static DataSet Nested(int orderID)
	{
		lock (Data)
		{
			DataSet result = Data.Clone();
			DataRow row = Data.Tables["Orders"].Rows.Find(orderID);
			if (row != null)
			{
				result.Tables["Orders"].ImportRow(row);
				foreach (DataRow detail in row.GetChildRows("Orders_OrderDetails"))
					result.Tables["OrderDetails"].ImportRow(detail);
			}
			result.AcceptChanges();
			return result;
		}
	}

	static void Add(Order order)
	{
		Data.Tables["Orders"].Rows.Add(ToRow(order, Data.Tables["Orders"]));
		foreach (OrderDetail detail in order.OrderDetails ?? new OrderDetail[0])
		{
			detail.OrderID = order.OrderID;
			Data.Tables["OrderDetails"].Rows.Add(ToRow(detail, Data.Tables["OrderDetails"]));
		}
		Data.AcceptChanges();
	}

	static T FromRow<T>(DataRow row) where T : new()
	{
		T item = new T();
		foreach (DataColumn column in row.Table.Columns)
			if (!row.IsNull(column))
				typeof(T).GetField(column.ColumnName).SetValue(item, row[column]);
		return item;
	}

	static DataRow ToRow(object item, DataTable table)
	{
		DataRow row = table.NewRow();
		foreach (DataColumn column in table.Columns)
			row[column] = item.GetType().GetField(column.ColumnName).GetValue(item) ?? DBNull.Value;
		return row;
	}
}
