<%@ WebService Class="NWOrdersWS" %>
