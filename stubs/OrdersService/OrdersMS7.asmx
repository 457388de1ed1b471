<%@ WebService Class="OrdersMS7" %>
