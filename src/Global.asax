<%@ Application Inherits="CalneLio.Global" Language="VB" %>
