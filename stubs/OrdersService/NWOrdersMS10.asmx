<%@ WebService Class="NWOrdersMS10" %>
