<%@ WebHandler Language="C#" Class="Isto" %>
