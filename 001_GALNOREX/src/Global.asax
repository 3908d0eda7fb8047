<%@ Application Inherits="GALNOREX.global_asax" Language="C#" %>
