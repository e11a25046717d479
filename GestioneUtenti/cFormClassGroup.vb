' Extends the generic form controller with per-group access control for items that carry a Gruppi
' collection. The group list is loaded before the base data, and its AbilitaGruppi flag drives the
' rest: new and copied items get the current user's groups, edits and deletions are refused for
' items outside those groups, and such items are greyed in the grid. The shared mUtente and
' mListaGruppi are handed to the dialog form on new, copy and edit.
Imports ClassiBase
Imports System.Data.SqlClient
Imports System.Drawing

Public Class cFormClassGroup(Of T1 As {IMyCollObjGroup(Of T4), New}, T2 As {IMyTableCollGroup(Of T1, T4), New}, T3 As {IMyDlgFormGroup(Of T1, cListaGruppi, cUtente), IMyDlgForm(Of T1), New}, T4 As IComparable) : Inherits cFormClassPlus(Of T1, T2, T3, T4)

    ''' <summary>
    ''' Shared with each dialog form opened for new, copy or edit; its connection string is set in
    ''' CustomConnectionString.
    ''' </summary>
    Protected mListaGruppi As New cListaGruppi
    Protected mUtente As New cUtente
    Public Property Utente() As cUtente
        Get
            Return mUtente
        End Get

        Set(ByVal value As cUtente)
            mUtente = value
        End Set
    End Property

    Protected Overrides Sub CustomConnectionString(ByVal iStr As String)
        mListaGruppi.ConnectionString = iStr
    End Sub

    Public Overrides Function CaricaDati() As Boolean
        ' The group list loads first; if that fails, the error is shown, the base data is never
        ' loaded and the result is False.
        Dim MyRet As Boolean = mListaGruppi.CaricaDati()
        If Not MyRet Then
            MsgBox(mErrCar & mListaGruppi.ExMessage, MsgBoxStyle.Exclamation, mMsgBoxCap)
        Else
            MyRet = MyBase.CaricaDati()
        End If
        Return MyRet
    End Function

    Protected Overrides Sub CustomNuovo(ByVal MyCollObj As T1, ByVal fNI As T3)
        ' With groups on, the item gets either the forced group alone or every key of the user's
        ' groups. Keys go through CInt, so they must be numeric strings: keys "3" and "5" add
        ' ("3",3) and ("5",5). With groups off the item always goes to group "1".
        If mListaGruppi.AbilitaGruppi Then
            If mUtente.ForzaGruppo Then
                MyCollObj.Gruppi.Add(mUtente.GruppoForzato, CInt(mUtente.GruppoForzato))
            Else
                Dim s As String
                For Each s In mUtente.Gruppi.Keys
                    MyCollObj.Gruppi.Add(s, CInt(s))
                Next
            End If
        Else
            MyCollObj.Gruppi.Add("1", 1)
        End If
        fNI.Utente = mUtente
        fNI.ListaGruppi = mListaGruppi
    End Sub

    ' Metodo che cusomizza le modifiche
    Protected Overrides Function CustomModifica(ByVal MyCollObj As T1, ByVal fNI As T3) As Boolean
        Dim MyRet As Boolean = True
        If mListaGruppi.AbilitaGruppi Then
            ' Returning False refuses the edit; the dialog is given the user and the list only
            ' when the edit goes ahead.
            If Not mUtente.AppartieneForza(MyCollObj.Gruppi) Then
                MsgBox(mNoModifica, MsgBoxStyle.Information, mMsgBoxTitle)
                MyRet = False
            Else
                fNI.Utente = mUtente
                fNI.ListaGruppi = mListaGruppi
            End If
        Else
            fNI.Utente = mUtente
            fNI.ListaGruppi = mListaGruppi
        End If

        Return MyRet
    End Function

    ' Metodo che cusomizza le copie
    Protected Overrides Sub CustomCopia(ByVal MyCollObj As T1, ByVal fNI As T3)
        ' Elimino il gruppo
        MyCollObj.Gruppi.Clear()
        ' e lo risiarico
        If mListaGruppi.AbilitaGruppi Then
            ' The groups copied from the source were cleared above, so the copy ends up with the
            ' same groups a new item would get.
            If mUtente.ForzaGruppo Then
                MyCollObj.Gruppi.Add(mUtente.GruppoForzato, CInt(mUtente.GruppoForzato))
            Else
                Dim s As String
                For Each s In mUtente.Gruppi.Keys
                    MyCollObj.Gruppi.Add(s, CInt(s))
                Next
            End If
        Else
            MyCollObj.Gruppi.Add("1", 1)
        End If
        fNI.Utente = mUtente
        fNI.ListaGruppi = mListaGruppi
    End Sub

    ' Metodo che cusomizza le eliminazioni
    Protected Overrides Function CustomElimina(ByVal MyCollObj As T1) As Boolean
        Dim MyRet As Boolean = True
        If mListaGruppi.AbilitaGruppi Then
            ' Uses the same AppartieneForza test as editing; deletion opens no dialog, so only the
            ' flag and the message result.
            If Not mUtente.AppartieneForza(MyCollObj.Gruppi) Then
                MsgBox(mNoElimina, MsgBoxStyle.Information, mMsgBoxTitle)
                MyRet = False
            End If
        End If
        Return MyRet
    End Function

    ' Metodo da chiamare per aggiungere elementi alla griglia (footer)
    Protected Overrides Sub AddToGridFooter(ByVal myObj As T1, ByVal result As Integer)
        ' The check reads the last grid row, so it relies on the item just added or changed being
        ' that row; all of its cells turn light gray when the user fails the group test.
        If result >= 0 Then ' L'ultima riga è un controllo solo se la riga è stata aggiunta o modificata
            If mListaGruppi.AbilitaGruppi Then
                If Not mUtente.AppartieneForza(myObj.Gruppi) Then
                    Dim i As Integer
                    For i = 0 To mDgw.ColumnCount - 1
                        mDgw.Rows(mDgw.Rows.Count - 1).Cells(i).Style.BackColor = Color.LightGray
                    Next
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Default Italian messages; UpdateLanguage replaces each one only when its key is in the
    ''' cFromClassGroup section, otherwise the default stays.
    ''' </summary>
    Private mErrCar As String = "Errore nel caricamento della lista dei gruppi. "
    Private mNoModifica As String = "L'elemento appartiene a un gruppo di cui l'utente non fa parte. Impossibile modificarlo"
    Private mNoElimina As String = "L'elemento appartiene a un gruppo di cui l'utente non fa parte. Impossibile eliminarlo"

    Public Overrides Sub UpdateLanguage(ByVal Lang As cLanguage)
        MyBase.UpdateLanguage(Lang)
        If Lang.ContainsKey("cFromClassGroup") Then
            Dim cSect As cLangSection = Lang("cFromClassGroup")
            If cSect.ContainsKey("ErrCar") Then
                mErrCar = cSect("ErrCar").Valore
            End If
            If cSect.ContainsKey("NoModifica") Then
                mNoModifica = cSect("NoModifica").Valore
            End If
            If cSect.ContainsKey("NoElimina") Then
                mNoElimina = cSect("NoElimina").Valore
            End If
        End If
    End Sub
End Class
