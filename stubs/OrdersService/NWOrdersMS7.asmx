<%@ WebService Class="NWOrdersMS7" %>
