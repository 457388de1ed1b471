<%@ WebService Class="OrdersXP1" %>
