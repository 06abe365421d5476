<%@ Application Codebehind="Global.asax.vb" Inherits="DDLApplication.Global_asax" Language="VB" %>
