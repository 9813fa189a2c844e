<%@ Application Inherits="Reports.GlobalParam" Language="C#" %>
