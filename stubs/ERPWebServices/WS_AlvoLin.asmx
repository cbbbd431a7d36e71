<%-- Stand-in for the ERP server's WS_AlvoLin service (class in WS_AlvoLin.cs) --%>
<%@ WebService Language="C#" Class="ERPWebServices.WS_AlvoLin, ERPWebServices" %>
