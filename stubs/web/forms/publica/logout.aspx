<%@ Page AutoEventWireup="false" Inherits="stubs.forms_publica_logout" %>
<%-- STAND-IN for the sign-in service: ends the session and goes to sign-in. --%>
