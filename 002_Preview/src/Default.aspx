<%@ Page AutoEventWireup="false" Inherits="Preview._Default" %>
