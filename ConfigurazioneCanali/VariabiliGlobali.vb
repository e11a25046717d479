''' <summary>
''' Texts and types shared by the input, output and alarm modules. The alarm codes are stored in
''' VarChar(5) columns (AllarmiAttivi, StoricoAllarmi), so StringToAllarm must read back what
''' StringaTipoAllarme writes.
''' </summary>
Public Module VariabiliGlobali

    Public Enum TIPO_WEBCAM
        NO_WEBCAM = 0
        WEBCAM_LOCALE = 1
        WEBCAM_NETWORK = 2
    End Enum

    Public Enum TIPO_NOTA
        TN_NONOTA = 0
        TN_NOTA = 1
        TN_NOACC = 2
    End Enum

    Private mAllStr() As String = {"", "H", "HH", "L", "LL", "C"}
    Private mAttStr() As String = {"Nessuna", "Allarme", "Allarme Audio", "Bypass Audio", "Eccita Relè", "Eccita Relè Audio", "Eccita Relè 2", "Imposta Valore", _
        "Mail", "Sms", "Mail Uscita", "Sms Uscita", "Sonoro", "Comando Dispositivo", "Comando Gruppo Dispositivi", "Comando Uscita", _
        "Accendi", "Spegni", "Impulso", "Invio Stato Mail", "Invio Stato Sms", "Invio Stato Blog", "Avviso Manutenzione Mail", "Avviso Manutenzione Sms", "Reset Totalizzatore"}

    Public Function StringaTipoAllarme(ByVal iAll As cIngresso.TIPO_ALLARME) As String
        If iAll < 0 OrElse iAll >= mAllStr.Length Then Return ""
        Return mAllStr(iAll)
    End Function

    ''' <summary>
    ''' Unknown or empty codes give NONE.
    ''' </summary>
    Public Function StringToAllarm(ByVal iStr As String) As cIngresso.TIPO_ALLARME
        If iStr Is Nothing OrElse iStr.Trim = "" Then Return cIngresso.TIPO_ALLARME.NONE
        For i As Integer = 1 To mAllStr.Length - 1
            If String.Compare(mAllStr(i), iStr.Trim, True) = 0 Then Return CType(i, cIngresso.TIPO_ALLARME)
        Next
        Return cIngresso.TIPO_ALLARME.NONE
    End Function

    Public Function StringaTipoAttività(ByVal iAtt As cIngresso.TIPO_ATTIVITA) As String
        If iAtt < 0 OrElse iAtt >= mAttStr.Length Then Return iAtt.ToString
        Return mAttStr(iAtt)
    End Function

    ''' <summary>
    ''' Only the action names are translated: the alarm codes are stored in the database and
    ''' read back with StringToAllarm.
    ''' </summary>
    Public Sub UpdateLanguage(ByVal Lang As ClassiBase.cLanguage)
        If Lang.SetSection("ConfigurazioneCanali") Then
            For i As Integer = 0 To mAttStr.Length - 1
                mAttStr(i) = Lang.CercaVoce("Attivita" & i, mAttStr(i))
            Next
        End If
    End Sub

End Module
