<%@ Application Codebehind="Global.asax.cs" Inherits="ExportExcel.MvcApplication" Language="C#" %>
