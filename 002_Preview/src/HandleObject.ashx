<%@ WebHandler Class="Preview.HandleObject" %>
