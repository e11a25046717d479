' Holds application-wide globals: product name, an input-list reference and an RS-232 modem object
' created eagerly.
Imports ClassiBase
Imports ConfigurazioneCanali
Imports GestioneUtenti
Imports MDI
Imports ModuloAllarmi
Imports StoricoDati
Imports ModuloMail
Imports StruttureDati
Imports StruttureDatiDImacImp

Partial Public Module VariabiliGlobali

    Public gProductName As String



    Public ListaIngressiBack As cListaIngressi
    Public Rs232 As New cModemRs232
End Module
