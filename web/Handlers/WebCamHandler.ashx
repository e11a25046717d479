<%@ WebHandler Language="C#" Class="WebCamHandler" %>
