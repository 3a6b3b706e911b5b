<%@ WebService Class="NorthWeb.WSProduct" %>
