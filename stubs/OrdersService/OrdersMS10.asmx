<%@ WebService Class="OrdersMS10" %>
