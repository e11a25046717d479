' Holds the probe-type enum, the display texts for probe, intervention, deadline and field-state
' kinds, and the yes/no labels shared across the module. UpdateLanguage overwrites these
' module-level arrays and labels in place from the active language, so any text read afterwards
' comes out translated.
Imports ClassiBase

Public Module VariabiliGlobali

    Public Enum TIPO_SONDA
        TS_INPUT = 0
        TS_OUTPUT = 1
    End Enum

    ''' <summary>
    ''' Indexes 0 and 1 line up with TS_INPUT and TS_OUTPUT, so a TIPO_SONDA value can index this
    ''' array directly.
    ''' </summary>
    Public StringaTipoSonda() As String = New String() {"Ingresso", "Uscita"}
    Public StringaTipoIntervento() As String = New String() {"Manutenzione Programmata", "Calibrazione Programmata", "Manutenzione Non Programmata", "Calibrazione Non Programmata", "Riparazione"}
    Public StringaTipoScadenza() As String = New String() {"Prossima Manutenzione", "Prossima Calibrazione"}
    Public StringaTipoCampo() As String = New String() {"In Manutenzione", "In Calibrazione"}

    Private mSi As String = "SI"
    Private mNo As String = "NO"

    Public Function SiNo(ByVal [bool] As Boolean) As String
        If [bool] Then
            Return mSi
        Else
            Return mNo
        End If
    End Function

    Public Sub UpdateLanguage(ByVal Lang As cLanguage)
        If Lang.SetSection("ManutenzioneSonde") Then
            For i As Integer = 0 To StringaTipoIntervento.Length - 1
                ' Keys are numbered from 1, so index 0 is looked up as "TipoInterventoStr1". The
                ' current text is passed as the fallback value.
                StringaTipoIntervento(i) = Lang.CercaVoce("TipoInterventoStr" & i + 1, StringaTipoIntervento(i))
            Next
            For i As Integer = 0 To StringaTipoSonda.Length - 1
                StringaTipoSonda(i) = Lang.CercaVoce("TipoSondaStr" & i + 1, StringaTipoSonda(i))
            Next
            For i As Integer = 0 To StringaTipoScadenza.Length - 1
                StringaTipoScadenza(i) = Lang.CercaVoce("TipoScadenzaStr" & i + 1, StringaTipoScadenza(i))
            Next
            For i As Integer = 0 To StringaTipoCampo.Length - 1
                StringaTipoCampo(i) = Lang.CercaVoce("TipoCampoStr" & i + 1, StringaTipoCampo(i))
            Next
        End If

        ' The yes/no labels come from the shared "Generali" section, not from this module's own
        ' section.
        If Lang.SetSection("Generali") Then
            mSi = Lang.CercaVoce("Si", mSi)
            mNo = Lang.CercaVoce("No", mNo)
        End If
    End Sub

End Module
