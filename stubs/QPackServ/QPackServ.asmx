<%@ WebService Class="QPackServ" %>
