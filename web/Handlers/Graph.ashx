<%@ WebHandler Language="C#" Class="Graph" %>
