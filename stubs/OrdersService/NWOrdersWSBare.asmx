<%@ WebService Class="NWOrdersWSBare" %>
