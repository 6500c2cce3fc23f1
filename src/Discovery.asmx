<%@ WebService Language="VB" Class="WSEServer.Discovery" %>
