Imports ConfigurazioneCanali

Partial Public Class cGestioneAllarmi

    ''' <summary>
    ''' Raises the alarm of slot index at Tempo: writes it to AllarmiAttivi (IDAll keeps its
    ''' number), marks the slot active and not acknowledged, and flags the change for the
    ''' windows and the main program. The caller then queues the "Inizio" actions.
    ''' </summary>
    Private Function AttivaAllarme(ByRef MyIngAll As cIngAll, ByVal Tempo As Date, ByVal index As Integer) As Boolean
        Dim myReturn As Boolean
        Try
            mMutTac.WaitOne()
            myReturn = InsertAllarme(MyIngAll, Tempo, index)
            MyIngAll(index) = True
            MyIngAll.Tacita(index) = False
            MyIngAll.Tacitato(index) = False
        Finally
            mMutTac.ReleaseMutex()
        End Try
        myReturn = myReturn And AggiornaActValue(MyIngAll.ID, 1)
        NuovoAllarme = True
        EventoListaAttivi()
        Return myReturn
    End Function

    ''' <summary>
    ''' Ends the alarm of slot index at Tempo (return to normal). An alarm already acknowledged
    ''' moves to StoricoAllarmi; one not yet acknowledged keeps its row with the end time until
    ''' AccettaAllarme closes it. Relays are released, and under INVIOAGGIUNTIVO.TUTTI an
    ''' acknowledged alarm sends its "Fine" notice now (otherwise "Acc & Fine" goes out on
    ''' acknowledgement).
    ''' </summary>
    Private Function DisattivaAllarme(ByRef MyIngAll As cIngAll, ByVal Tempo As Date, ByVal index As Integer) As Boolean
        Dim myReturn As Boolean
        Try
            mMutTac.WaitOne()
            MyIngAll(index) = False
            If MyIngAll.Tacita(index) Then
                myReturn = FinisciAllarme(MyIngAll.IDAll(index), Tempo, 0, "")
                Dim myCriticita As Criticita = mListaCriticita.GetByID(MyIngAll.Criticita(index))
                If Not myCriticita Is Nothing AndAlso myCriticita.Invio = Criticita.INVIOAGGIUNTIVO.TUTTI Then
                    NotificaAzioni(MyIngAll, Tempo, index, "Fine")
                End If
            Else
                myReturn = AggiornaAllarme(MyIngAll.IDAll(index), Tempo, True, 0, "")
            End If
            NotificaAzioni(MyIngAll, Tempo, index, "Fine Relé")
        Finally
            mMutTac.ReleaseMutex()
        End Try
        If Not IsAllarm(MyIngAll.ID) Then myReturn = myReturn And AggiornaActValue(MyIngAll.ID, 0)
        EventoListaAttivi()
        Return myReturn
    End Function
End Class
