<%@ Application Inherits="WSEServer.Global" %>
