' Builds the group filter menu and keeps the form's input channels up to date. CaricaMenuGruppi
' fills the parallel arrays MyTSGruppi and MyNomeGruppo. OnMyGroupClick looks up the clicked text
' in those arrays to set or clear the user's forced group, then calls RicaricaVis.
' AggiornaIngressi reads polled variables from _nodes into each enabled input, while
' GeneraIngressi feeds inputs from the demo channels in MyDemo. Both handle plain inputs first and
' derived inputs (type 2 formulas, type 3 totalizers) after, so derived values use this cycle's
' readings. Every update goes to both MySalva and ModuloAllarmi.
Imports ClassiBase
Imports GestioneUtenti
Imports StruttureDati
Imports ConfigurazioneCanali
Imports SalvataggioDati
Imports CALRAVEL.Nodes

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form
    Implements ILanguage

#Region " PRIVATE METHODS "

    ''' <summary>
    ''' Sizes the arrays before filling them. ReDim n gives n+1 elements, with index 0 for the "all"
    ''' entry and one slot per group shown. For example, a user in group "1" with 3 active groups
    ''' gets x = 3 and arrays of 4 elements. Users in neither "1" nor "2" get one slot per key in
    ''' their own Gruppi.
    ''' </summary>
    Private Sub CaricaMenuGruppi()
        Dim MyMod As Integer = 0
        Dim r As String
        Dim g As cGruppo
        Dim x As Integer = 0
        If mAbGruppi Then
            GruppiToolStripMenuItem.Visible = True
            'Creo i menu
            If mUtente.Gruppi.Contains("1") Then
                ' Users in "1" see every active group below, so every active group is counted.
                For Each g In mListaGruppi.Tipi.Values
                    If g.Attivo Then x += 1
                Next
                ReDim MyTSGruppi(x)
                ReDim MyNomeGruppo(x)
            ElseIf mUtente.Gruppi.Contains("2") Then
                '12 vale per entrambi
                For Each g In mListaGruppi.Tipi.Values
                    If g.Attivo AndAlso g.ID <> 1 Then x += 1
                Next
                ' For users in group "2" but not "1", the group with ID 1 is skipped below, so
                ' it is not counted: slot 0 for "all" plus one slot per other active group.
                ReDim MyTSGruppi(x)
                ReDim MyNomeGruppo(x)
            Else
                ReDim MyTSGruppi(mUtente.Gruppi.Count)
                ReDim MyNomeGruppo(mUtente.Gruppi.Count)
            End If
            GruppiToolStripMenuItem.DropDownItems.Clear()
            ' Slot 0 always holds the "all" entry (mTutti); OnMyGroupClick treats index 0 as
            ' clearing the forced group.
            MyNomeGruppo(MyMod) = mTutti
            MyTSGruppi(MyMod) = GruppiToolStripMenuItem.DropDownItems.Add(mTutti)
            MyTSGruppi(MyMod).CheckOnClick = False
            ' All items share one handler, which identifies the clicked item by its text rather
            ' than by its index.
            AddHandler MyTSGruppi(MyMod).Click, AddressOf OnMyGroupClick
            MyMod = 1
            If mUtente.Gruppi.Contains("1") Or mUtente.Gruppi.Contains("2") Then
                For Each g In mListaGruppi.Tipi.Values
                    If g.Attivo Then
                        Dim ab As Boolean = True
                        ' Group ID 1 is shown only to users in group "1", which matches the count
                        ' taken for group "2" users above.
                        If g.ID = 1 AndAlso (Not mUtente.Gruppi.Contains("1")) Then
                            ab = False
                        End If
                        If ab Then
                            MyNomeGruppo(MyMod) = g.Nome
                            MyTSGruppi(MyMod) = GruppiToolStripMenuItem.DropDownItems.Add(g.Nome)
                            MyTSGruppi(MyMod).CheckOnClick = False
                            AddHandler MyTSGruppi(MyMod).Click, AddressOf OnMyGroupClick
                            MyMod += 1
                        End If
                    End If
                Next
            Else
                ' Each key of the user's Gruppi is treated as a group ID and turned into a display
                ' name with GruppoFromID.
                For Each r In mUtente.Gruppi.Keys
                    Dim str As String
                    str = mListaGruppi.GruppoFromID(r)
                    MyNomeGruppo(MyMod) = str
                    MyTSGruppi(MyMod) = GruppiToolStripMenuItem.DropDownItems.Add(str)
                    MyTSGruppi(MyMod).CheckOnClick = False
                    AddHandler MyTSGruppi(MyMod).Click, AddressOf OnMyGroupClick
                    MyMod += 1
                Next
            End If
            ' The menu always starts with "all" checked; mUtente.ForzaGruppo is not read here.
            MyTSGruppi(0).Checked = True
        Else
            GruppiToolStripMenuItem.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Finds the clicked item's index by comparing its text with MyNomeGruppo, so the first match
    ''' wins if two names are equal. It unchecks every item and then checks the match. Index 0
    ''' clears the forced group, and any other index forces the matching group ID. RicaricaVis runs
    ''' only when the forced state or group actually changes; clicking the group that is already
    ''' forced reloads nothing.
    ''' </summary>
    Private Sub OnMyGroupClick(ByVal sender As Object, ByVal e As EventArgs)
        'Viene chiamata quando cambio gruppo
        Dim Liv As Integer = -1
        Dim r As Integer
        Dim NomeGruppo As String
        Dim mSender As ToolStripMenuItem = sender
        ' IniziaTimer is called on every click, before the lookup and even when no name matches.
        IniziaTimer()
        'Cerco il nome
        NomeGruppo = mSender.Text
        If MyNomeGruppo.Length > 0 Then
            For r = 0 To MyNomeGruppo.Length - 1
                If NomeGruppo = MyNomeGruppo(r) Then
                    Liv = r
                    Exit For
                End If
            Next
            For r = 0 To MyTSGruppi.Length - 1
                MyTSGruppi(r).Checked = False
            Next
            'Se ho trovato qualcosa
            If Liv >= 0 Then
                MyTSGruppi(Liv).Checked = True
                If Liv = 0 Then
                    If mUtente.ForzaGruppo Then
                        'Lo passo nel gruppo di prima
                        mUtente.ForzaGruppo = False
                        RicaricaVis()
                    End If
                Else
                    If mUtente.ForzaGruppo Then
                        ' The group is fetched from Tipi by the menu text, which relies on Tipi
                        ' being keyed by the same name that is shown in the menu.
                        Dim MyGroup As cGruppo = mListaGruppi.Tipi.Item(NomeGruppo)
                        If mUtente.GruppoForzato <> MyGroup.ID.ToString Then
                            mUtente.GruppoForzato = MyGroup.ID.ToString
                            RicaricaVis()
                        End If
                    Else
                        mUtente.ForzaGruppo = True
                        Dim MyGroup As cGruppo = mListaGruppi.Tipi.Item(NomeGruppo)
                        mUtente.GruppoForzato = MyGroup.ID.ToString
                        RicaricaVis()
                    End If
                End If
            End If
        End If
    End Sub

#End Region

#Region " IMPOSTAZIONI "

    ''' <summary>
    ''' Simulates acquisition. MyDemo.Genera produces values for all demo channels. The first pass
    ''' handles plain and datalogger inputs, and the second pass handles formulas and totalizers. A
    ''' channel is processed only while ComRes is below 1 (0 or a negative error code). Setting
    ''' ComRes to 1 marks the result as consumed, so it is not processed twice.
    ''' </summary>
    Private Sub GeneraIngressi()
        'Metodo che serve a simulare l'arrivo dei valori e dei batch 
        Dim MyIngr As cMainIngresso
        Dim MyCan As cDemoCan

        Try
            MyDemo.Genera()
            For Each MyIngr In ListaIngressi.Tipi.Values
                If MyIngr.Abilitato Then
                    If MyDemo.Tipi.Contains(MyIngr.ID) Then
                        MyCan = MyDemo.Tipi(MyIngr.ID)
                        ' ComRes below 1 means a fresh result: 0 for success or a negative code
                        ' for an error. The code is copied to the input before any value is used.
                        If MyCan.ComRes < 1 Then
                            MyIngr.ComResult = MyCan.ComRes
                            If MyIngr.DataLogger Then
                                If MyIngr.TipoIngresso = 0 Then
                                    'Analogico
                                    Try
                                        Dim Val() As Datalogger.DLEntry
                                        ' The newest value is the last entry of the last block in
                                        ' MyCan.List. If the list or the block is empty, indexing
                                        ' throws, the exception is swallowed, and the previous
                                        ' value stays.
                                        Val = CType(MyCan.List(MyCan.List.Count - 1), Queue(Of Datalogger.DLEntry)).ToArray()
                                        MyIngr.AnalogValue = FormatNumber(Val(Val.Length - 1).Value, MyIngr.Decimali)
                                    Catch ex As Exception
                                    End Try
                                Else
                                    'Digitale
                                    Try
                                        Dim Val() As Datalogger.DLEntry
                                        Val = CType(MyCan.List(MyCan.List.Count - 1), Queue(Of Datalogger.DLEntry)).ToArray()
                                        MyIngr.DigitalValue = Val(Val.Length - 1).Value
                                    Catch ex As Exception
                                    End Try
                                End If
                                'Aggiorno l'archivio dati 
                                MySalva.AggiornaBatch(MyIngr.ID, MyCan.List, MyIngr.ComResult)
                                'Aggiorno il modulo allarmi
                                ModuloAllarmi.AggiornaBatchIngresso(MyIngr.ID, MyCan.List, MyCan.ComRes, MyCan.ErrDescr, Now)
                                'Cancello la lista
                                MyCan.CancellaLista()
                                'Registro l'acquisizione
                                MyIngr.UltimoScarico = Now
                            Else
                                ' Types other than 0 and 1 are not updated in this pass.
                                If MyIngr.TipoIngresso = 0 Then
                                    'Analogico
                                    MyIngr.AnalogValue = FormatNumber(MyCan.AnalogValue, MyIngr.Decimali)
                                    MySalva.AggiornaAnalogico(MyIngr.ID, MyIngr.AnalogValue, MyCan.ComRes, Now)
                                    ModuloAllarmi.AggiornaValoreIngresso(MyIngr.ID, MyIngr.AnalogValue, MyCan.ComRes, MyCan.ErrDescr, Now)
                                ElseIf MyIngr.TipoIngresso = 1 Then
                                    'Digitale
                                    MyIngr.DigitalValue = MyCan.AnalogValue
                                    'Aggiorno L'analog value per le stati in tempo  reale
                                    MySalva.AggiornaAnalogico(MyIngr.ID, MyIngr.DigitalValue, MyCan.ComRes, Now)
                                    ModuloAllarmi.AggiornaValoreIngresso(MyIngr.ID, MyIngr.DigitalValue, MyCan.ComRes, MyCan.ErrDescr, Now)
                                End If
                            End If
                            ' Types 2 and 3 keep ComRes below 1 here so the second pass still sees
                            ' them. Marking plain inputs Valido lets formulas and totalizers use
                            ' them in the same cycle.
                            If MyIngr.TipoIngresso <> 2 And MyIngr.TipoIngresso <> 3 Then
                                MyIngr.Valido = True
                                MyCan.ComRes = 1
                            End If
                        End If
                    Else  'Non ho generato l'ingresso numerico -> scarto 
                    End If
                End If
            Next

            ' Runs only after every plain input has been refreshed, so derived inputs read this
            ' cycle's values.
            For Each MyIngr In ListaIngressi.Tipi.Values
                If MyIngr.Abilitato Then
                    If MyDemo.Tipi.Contains(MyIngr.ID) Then
                        MyCan = MyDemo.Tipi(MyIngr.ID)
                        If MyCan.ComRes < 1 Then
                            MyIngr.ComResult = MyCan.ComRes
                            If Not MyIngr.DataLogger Then
                                'Se Funzione matematica 
                                If MyIngr.TipoIngresso = 2 Then
                                    GeneraFunzioneMatematica(MyIngr)
                                    MyCan.ComRes = 1
                                ElseIf MyIngr.TipoIngresso = 3 Then
                                    'Se Funzione Totalizzatore
                                    GeneraTotalizzatore(MyIngr)
                                    MyCan.ComRes = 1
                                End If
                            End If
                        End If
                    End If
                End If
            Next
            ' Clearing the last message means an error that recurs after a successful run is
            ' logged again.
            mExMessGenIngr = ""
        Catch ex As Exception
            ' An error is logged only when its message differs from the last one logged, so a
            ' repeating failure does not flood the log.
            If mExMessGenIngr <> ex.Message Then
                mExMessGenIngr = ex.Message
                WriteAppLog(ex, "GeneraIngressi " & ex.StackTrace)
                LogMsg(mErrore & " GeneraIngressi: " & ex.Message)
                gLog = True
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Builds the expression text by replacing each input ID found in the formula with that input's
    ''' current value. Matching is a plain substring search, so an ID contained inside a longer ID
    ''' also matches there. Digital inputs contribute DigitalValue and others contribute
    ''' AnalogValue.
    ''' </summary>
    Private Sub GeneraFunzioneMatematica(ByVal iIngr As cMainIngresso)
        Dim MyIngr As cMainIngresso
        Dim myFormula As String
        Dim OK As Boolean
        'Controllo la formula e ci sostituisco il valore del canale
        myFormula = iIngr.Formula
        'Verifico la condizione per eseguire il calcolo della formula 
        'ovvero che gli ingressi usati non siano scaduti

        OK = True

        For Each MyIngr In ListaIngressi.Tipi.Values
            If myFormula.IndexOf(MyIngr.ID) >= 0 Then
                ' A referenced input is usable only if it is enabled, valid and has ComResult 0.
                ' If any one fails, OK becomes False, evaluation is skipped, and the previous
                ' AnalogValue is kept.
                If MyIngr.Abilitato And MyIngr.Valido And MyIngr.ComResult = 0 Then
                    'VErifico cosa declassificare l'ingresso digitale se 0 o 1
                    If MyIngr.TipoIngresso = 1 Then
                        myFormula = myFormula.Replace(MyIngr.ID, MyIngr.DigitalValue.ToString())
                    Else
                        myFormula = myFormula.Replace(MyIngr.ID, MyIngr.AnalogValue.ToString())
                    End If
                Else
                    'Se un ingr. della formula non e' valido esco da questo ingresso
                    OK = False
                End If
            End If
        Next

        If OK Then

            'Calcolo la formula 
            Dim MyLoc As New FormulasEditor.cFormula()
            Try
                ' FormatNumber rounds the result to Decimali places; for example, 12.3456 with 2
                ' decimals becomes 12.35. If evaluation throws, the value and both archives are
                ' left unchanged.
                iIngr.AnalogValue = FormatNumber(MyLoc.Evaluate(myFormula), iIngr.Decimali)
                MySalva.AggiornaAnalogico(iIngr.ID, iIngr.AnalogValue, 0, Now)
                ModuloAllarmi.AggiornaValoreIngresso(iIngr.ID, iIngr.AnalogValue, 0, "", Now)
            Catch ex As Exception
            End Try

        End If
        ' The input is marked valid even when the formula was not evaluated.
        iIngr.Valido = True
    End Sub

    ''' <summary>
    ''' Keeps a running total in AnalogValue by adding the source's current value on each call. For
    ''' example, a total of 10.5 plus a source reading of 2.3 with 1 decimal gives 12.8. A digital
    ''' source adds 0 or 1, which counts the cycles in which it was active.
    ''' </summary>
    Private Sub GeneraTotalizzatore(ByVal iIngr As cMainIngresso)
        'Se Funzione Totalizzatore
        If Not iIngr.Valido Then iIngr.AnalogValue = 0
        ' Sorgente is the key of the source input. If the source is missing or unusable, the total
        ' is neither changed nor saved, but the input is still marked valid below.
        If ListaIngressi.Tipi.Contains(iIngr.Sorgente) Then
            Dim SorgIngr As cMainIngresso = ListaIngressi.Tipi(iIngr.Sorgente)
            If SorgIngr.Abilitato And SorgIngr.Valido And SorgIngr.ComResult = 0 Then
                If SorgIngr.TipoIngresso = 1 Then
                    Try
                        iIngr.AnalogValue = FormatNumber(iIngr.AnalogValue + SorgIngr.DigitalValue, iIngr.Decimali)
                    Catch ex As Exception
                        ' Any failure to add or format the value resets the total to 0.
                        iIngr.AnalogValue = 0
                    End Try
                Else
                    Try
                        iIngr.AnalogValue = FormatNumber(iIngr.AnalogValue + SorgIngr.AnalogValue, iIngr.Decimali)
                    Catch ex As Exception
                        iIngr.AnalogValue = 0
                    End Try
                End If
                MySalva.AggiornaAnalogico(iIngr.ID, iIngr.AnalogValue, 0, Now)
                ModuloAllarmi.AggiornaValoreIngresso(iIngr.ID, iIngr.AnalogValue, 0, "", Now)
            End If
        End If
        iIngr.Valido = True
    End Sub

    ''' <summary>
    ''' The first pass reads polled variables by FullAddress for enabled inputs and dispatches by
    ''' type, refreshing gLastValidValue whenever a value arrives. The second pass runs MyCan.Genera
    ''' for each demo channel and computes only formulas and totalizers. Auto-restart raises
    ''' gReloadAll when no value has arrived for a configured time.
    ''' </summary>
    Private Sub AggiornaIngressi()
        'Aggiorno gli ingressi 
        Dim MyIngr As cMainIngresso
        Dim MyVar As CALRAVEL.Nodes.Vars.Var

        Dim nIngressiValidi As Integer = 0

        Try
            For Each MyIngr In ListaIngressi.Tipi.Values
                If MyIngr.Abilitato Then
                    'Aggiorno le variabili 
                    If _nodes.Vars.Contains(MyIngr.FullAddress) Then
                        ' Counted whether or not a value was acquired; auto-restart is considered
                        ' only when at least one input maps to a known variable.
                        nIngressiValidi = nIngressiValidi + 1
                        MyVar = _nodes.Vars.Item(MyIngr.FullAddress)
                        If MyVar.PolledValueAcquired Then
                            'Leggo il valore della variabile 
                            If MyIngr.TipoIngresso = 0 Then
                                'Analogica
                                AggiornaIngressoAnalogico(MyIngr, MyVar)
                            ElseIf MyIngr.TipoIngresso = 1 Then
                                'Digitale
                                AggiornaIngressoDigitale(MyIngr, MyVar)
                            End If
                            'Setto l'ultimo valore valido
                            gLastValidValue = Now
                            'Rimetto l'ingresso in stato valido
                            If MyIngr.TipoIngresso <> 2 And MyIngr.TipoIngresso <> 3 Then
                                MyIngr.Valido = True
                            End If
                        End If
                    End If
                End If
            Next
            'Se attiva la demo 
            For Each MyIngr In ListaIngressi.Tipi.Values
                If MyIngr.Abilitato Then
                    If MyDemo.Tipi.Contains(MyIngr.ID) Then
                        Dim MyCan As cDemoCan
                        MyCan = MyDemo.Tipi(MyIngr.ID)
                        MyCan.Genera()
                        If MyCan.ComRes < 1 Then
                            MyIngr.ComResult = MyCan.ComRes
                            If Not MyIngr.DataLogger Then
                                'Se Funzione matematica 
                                If MyIngr.TipoIngresso = 2 Then
                                    GeneraFunzioneMatematica(MyIngr)
                                    MyCan.ComRes = 1
                                ElseIf MyIngr.TipoIngresso = 3 Then
                                    'Se Funzione Totalizzatore
                                    GeneraTotalizzatore(MyIngr)
                                    MyCan.ComRes = 1
                                End If
                            End If
                        End If
                    End If
                End If
            Next
            'Autorestart
            If Me.mAltreImpostazioni.AutoRestart AndAlso nIngressiValidi > 0 Then
                'Mi devo muovere su tempo/volte del polling
                Select Case mAltreImpostazioni.AutoRestartType
                    ' For example, with AutoRestartSeconds = 60 and the last value at 10:00:00, a
                    ' check at 10:01:01 sets gReloadAll. Resetting gLastValidValue starts a new
                    ' window so the flag is not raised again on the next call.
                    Case VariabiliGlobali.TIPO_RESTART.TR_SECONDI
                        'Secondi
                        If gLastValidValue.AddSeconds(mAltreImpostazioni.AutoRestartSeconds) < Now Then
                            'Devo resettare
                            gLastValidValue = Now
                            gReloadAll = True
                        End If
                    ' The window is gBigPolling × AutoRestartTimes seconds; for example, 5 × 10
                    ' gives 50 seconds without a valid value.
                    Case VariabiliGlobali.TIPO_RESTART.TR_VOLTE
                        'Conto i polling
                        If gLastValidValue.AddSeconds(gBigPolling * mAltreImpostazioni.AutoRestartTimes) < Now Then
                            'Devo resettare
                            gLastValidValue = Now
                            gReloadAll = True
                        End If
                End Select
            End If
            mExMessAggIngr = ""
        Catch ex As Exception
            ' Uses the same once-per-distinct-message logging as GeneraIngressi, but does not set
            ' gLog.
            If mExMessAggIngr <> ex.Message Then
                mExMessAggIngr = ex.Message
                WriteAppLog(ex, "AggiornaIngressi " & ex.StackTrace)
                LogMsg(mErrore & " AggiornaIngressi: " & ex.Message)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Datalogger inputs drain every pending block and pass the whole list to the archive and
    ''' alarms. Plain inputs take a valid numeric value rounded to Decimali. A non-numeric value or
    ''' a formatting failure returns early, leaving ComResult and the archives untouched. An invalid
    ''' value keeps the old AnalogValue and saves it together with the error code.
    ''' </summary>
    Private Sub AggiornaIngressoAnalogico(ByVal MyIngr As cMainIngresso, ByVal MyVar As CALRAVEL.Nodes.Vars.Var)
        Dim myEx As Integer = 0
        Dim myErrDescr As String = String.Empty
        Dim t As Date
        If MyIngr.DataLogger Then
            'Se in datalogger 
            If MyVar.ValueIsValid = False Then
                myEx = EstraiEccezioneVariabile(MyVar, myErrDescr)
            End If
            'Aggiorno l'archivio dati
            Dim LBloks As New List(Of Datalogger.DLBlock)
            ' Blocks are dequeued until Read returns False, so each block leaves the variable's
            ' queue and is archived once.
            While MyVar.Datalogger.Blocks.Read()
                LBloks.Add(MyVar.Datalogger.Blocks.Dequeue)
            End While
            Try
                'Prendo l'ultimo valore
                Dim Arr As Datalogger.DLEntry() = CType(LBloks(LBloks.Count - 1), Queue(Of Datalogger.DLEntry)).ToArray()
                MyIngr.AnalogValue = FormatNumber(Arr(Arr.Length - 1).Value, MyIngr.Decimali)
            Catch ex As Exception
            End Try
            MyIngr.ComResult = myEx
            MySalva.AggiornaBatch(MyIngr.ID, LBloks, myEx)
            ModuloAllarmi.AggiornaBatchIngresso(MyIngr.ID, LBloks, myEx, myErrDescr, Now)
            'setto l'ultimo scarico
            MyIngr.UltimoScarico = Now
        Else
            'Altrimenti  
            If MyVar.ValueIsValid Then
                'Controllo tipo di dato
                If IsNumeric(MyVar.Value) Then
                    Try
                        MyIngr.AnalogValue = FormatNumber(MyVar.Value, MyIngr.Decimali)
                    Catch ex As Exception
                        WriteAppLog(ex, "AggiornaIngressoAnalogico " & ex.StackTrace)
                        LogMsg(mErrore & " AggiornaIngressoAnalogico: " & ex.Message)
                        Exit Sub
                    End Try
                Else
                    Exit Sub
                End If
            Else
                myEx = EstraiEccezioneVariabile(MyVar, myErrDescr)
            End If
            'setto il risultato della comunicazione
            MyIngr.ComResult = myEx

            t = Now()
            MySalva.AggiornaAnalogico(MyIngr.ID, MyIngr.AnalogValue, MyIngr.ComResult, t)
            ' Modulo allarmi
            ModuloAllarmi.AggiornaValoreIngresso(MyIngr.ID, MyIngr.AnalogValue, MyIngr.ComResult, myErrDescr, t)
        End If
    End Sub

    ''' <summary>
    ''' Any nonzero numeric value gives 1 and zero gives 0; for example, a value of 2 stores 1. The
    ''' digital value is archived through the same analog path. Non-numeric values and conversion
    ''' failures return early without updating ComResult.
    ''' </summary>
    Private Sub AggiornaIngressoDigitale(ByVal MyIngr As cMainIngresso, ByVal MyVar As CALRAVEL.Nodes.Vars.Var)
        Dim t As Date
        Dim myEx As Integer = 0
        Dim myErrDescr As String = String.Empty

        If MyVar.ValueIsValid Then
            'Controllo tipo di dato
            If IsNumeric(MyVar.Value) Then
                Try
                    If MyVar.Value Then
                        MyIngr.DigitalValue = 1
                    Else
                        MyIngr.DigitalValue = 0
                    End If
                Catch ex As Exception
                    WriteAppLog(ex, "AggiornaIngressoDigitale " & ex.StackTrace)
                    LogMsg(mErrore & " AggiornaIngressoDigitale: " & ex.Message)
                    Exit Sub
                End Try
            Else
                Exit Sub
            End If
        Else
            myEx = EstraiEccezioneVariabile(MyVar, myErrDescr)
        End If
        'setto il risultato della comunicazione
        MyIngr.ComResult = myEx

        t = Now()
        MySalva.AggiornaAnalogico(MyIngr.ID, MyIngr.DigitalValue, MyIngr.ComResult, t)
        ' Modulo allarmi
        ModuloAllarmi.AggiornaValoreIngresso(MyIngr.ID, MyIngr.DigitalValue, MyIngr.ComResult, myErrDescr, t)
    End Sub

    ''' <summary>
    ''' Returns 0 and an empty description when the variable has no exception. Otherwise it returns
    ''' the error code as zero or negative, negating positive codes (ErrCode 7 gives -7). This
    ''' matches the checks elsewhere that treat ComResult 0 as good and values below 1 as fresh
    ''' results.
    ''' </summary>
    Private Function EstraiEccezioneVariabile(ByVal myVar As CALRAVEL.Nodes.Vars.Var, ByRef descrizione As String) As Integer
        Dim ris As Integer = 0
        Dim strDescr As String = String.Empty

        If myVar.Exception IsNot Nothing Then
            If myVar.Exception.ErrCode > 0 Then
                ris = -CType(myVar.Exception.ErrCode, Integer)
            Else
                ris = CType(myVar.Exception.ErrCode, Integer)
            End If
            strDescr = myVar.Exception.Message
        End If
        descrizione = strDescr
        'ritorno codice errore
        Return ris
    End Function

#End Region

End Class
