' Holds the main window's references to the nodes object, an alarm object and the child forms it
' opens for configuration, history and statistics. Each field is declared WithEvents, so any
' MainForm method with a Handles clause on one of these fields is attached to whatever object that
' field currently holds.
Option Strict On
Option Explicit On

Imports System.Windows.Forms
Imports ClassiBase
Imports System.Resources
Imports WebCam.WebCam


Partial Public Class MainForm
    Inherits System.Windows.Forms.Form
    Implements ILanguage


    ''' <summary>
    ''' Assigning a new object here detaches Handles-bound handlers from the previous object and
    ''' attaches them to the new one.
    ''' </summary>
    Private WithEvents _nodes As CALRAVEL.Nodes.Nodes

    Private WithEvents ModuloAllarmi As ModuloAllarmi.cGestioneAllarmi
    Private WithEvents MyAllarmForm As ModuloAllarmi.fAllarmiAttivi
    Private WithEvents MyRiepilogo As RiepilogoIngressi.fRiepilogo
    Private WithEvents MyConfIng As ConfigurazioneCanali.fConfCanali
    Private WithEvents MyConfUsc As ConfigurazioneCanali.fConfUscite
    Private WithEvents MyConfVis As ConfigurazioneCanali.fConfTrend
    Private WithEvents MyConfSin As Modulo_Sinottici.fConfSinottici
    Private WithEvents MyConfUt As GestioneUtenti.fUtenti
    Private WithEvents MyConfWeb As WebConf.fConfWeb
    Private WithEvents MyConfMail As ModuloMail.fMailConf
    Private WithEvents MyConfSms As InvioSms.fGestSms
    Private WithEvents MyConfStato As InvioStato.fStatoSistema


    Private WithEvents MyConfDb As ConfigurazioneDB.fDimData

    Private WithEvents MyAnaForm As StoricoDati.fStoricoAna

    ' Form con i vecchi allarmi
    Private WithEvents MyAllForm As ModuloAllarmi.fStoricoAllarmi

    Private WithEvents MyStatisticheForm As ModuloStatistiche.fStatistiche

    Private WithEvents MyConfOthers As fAltro

End Class
