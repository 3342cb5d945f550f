<%@ WebHandler Language="C#" Class="CalendarAdmin.showSponsorLogo" %>
