<%@ Page AutoEventWireup="false" Inherits="tblFilter" %>
