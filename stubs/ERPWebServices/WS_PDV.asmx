<%-- Stand-in for the ERP server's WS_PDV service (class in WS_PDV.cs) --%>
<%@ WebService Language="C#" Class="ERPWebServices.WS_PDV, ERPWebServices" %>
