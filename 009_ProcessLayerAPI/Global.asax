<%@ Application Codebehind="App_Start/Global.asax.cs" Inherits="ProcessLayerAPI.WebApiApplication" Language="C#" %>
