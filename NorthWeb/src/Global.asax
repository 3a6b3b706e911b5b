<%@ Application Inherits="NorthWeb.Global" %>
