<%@ Page AutoEventWireup="false" Inherits="_Preview" %>
