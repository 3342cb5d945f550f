<%@ Application Language="C#" Inherits="CalendarAdmin.Global_asax" %>
