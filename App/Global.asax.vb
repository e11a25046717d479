' Handles application and session events, but only the error event does work: each unhandled error
' is written as a one-line message through the log class, using the connection string from a new
' global settings object, and then as a detailed entry in the Windows event log.
Option Explicit On
Option Strict On

Imports System
Imports System.Web
Imports System.Web.SessionState
Imports System.Diagnostics


Namespace ASP
Public Class global_asax
    Inherits System.Web.HttpApplication

    Sub Application_Start(ByVal sender As Object, ByVal e As EventArgs)
        ' Si avvia all'avvio dell'applicazione
    End Sub
    Sub Application_End(ByVal sender As Object, ByVal e As EventArgs)
        ' Si innesca al termine dell'applicazione
    End Sub
    Sub Application_Error(ByVal sender As Object, ByVal e As EventArgs)
        ' Si innesca quando si verifica un errore
        Try
            Dim myEx As Exception
            ' If no error is recorded this returns Nothing, and the later Message access throws
            ' into the empty handler.
            myEx = Server.GetLastError()
            Dim myLogClass As ClassiGen.cLog
            Dim myGlobal As cGlobal
            myLogClass = New ClassiGen.cLog
            myGlobal = New cGlobal()
            myLogClass.ConnectionString = myGlobal.gConnStrConf
            myLogClass.ScriviMessaggio("Web Error. URL: " & Request.Url.ToString & ". Error: " & myEx.Message)

            Dim errorMessage As Text.StringBuilder = New Text.StringBuilder
            errorMessage.AppendLine("URL: " & Request.Url.ToString)
            errorMessage.AppendLine("Errore: " & vbCrLf & myEx.Message)
            ' The referer header may be absent, so in that case the label is written with an empty
            ' value.
            If Request.UrlReferrer IsNot Nothing Then
                errorMessage.AppendLine("Referer: " & vbCrLf & Request.UrlReferrer.ToString)
            Else
                errorMessage.AppendLine("Referer: " & vbCrLf)
            End If
            errorMessage.AppendLine("Browser: " & Request.UserAgent)
            errorMessage.AppendLine("IP: " & Request.UserHostAddress)
            errorMessage.AppendLine("Stack Trace: " & myEx.StackTrace)

            ' Any failure here or earlier, including a failure to write to the event log, is
            ' swallowed so that no exception escapes this handler.
            System.Diagnostics.EventLog.WriteEntry("Ralravik Telecontrollo Web Server", errorMessage.ToString(), EventLogEntryType.Error)
        Catch ex As Exception

        End Try
    End Sub
    Sub Session_Start(ByVal sender As Object, ByVal e As EventArgs)
        ' Si avvia quando viene avviata la sessione
    End Sub
    Sub Session_End(ByVal sender As Object, ByVal e As EventArgs)
        ' Si innesca al termine della sessione
    End Sub
End Class
End Namespace
