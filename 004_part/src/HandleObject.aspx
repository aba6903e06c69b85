<%@ Page AutoEventWireup="false" Inherits="HandleObject" %>
