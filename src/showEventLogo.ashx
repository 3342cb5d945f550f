<%@ WebHandler Language="C#" Class="CalendarAdmin.showEventLogo" %>
