<%@ Application Codebehind="Global.asax.cs" Inherits="Jalritor.ERP.Web.WebApiApplication" Language="C#" %>
