<%@ WebHandler Language="C#" Class="Scala" %>
