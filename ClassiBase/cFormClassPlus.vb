' Drives a grid-based editor for a keyed collection: T2 holds the items of type T1 keyed by T4, a
' DataGridView shows them, and a T3 dialog edits one item at a time. The form calls CaricaDati to
' load the items and fill the grid. Nuovo, Modifica, Copia and Elimina then change the collection
' in memory and set mMod, Salva writes it back, and BaseFormClosing asks about unsaved changes on
' exit. The overridable Custom* methods, AddToGrid and AddToGridFooter are hooks a subclass fills
' in around each step. Dgw and StatusLabel must be assigned before these actions run, and
' UpdateLanguage swaps in localized message texts.
Imports System.Windows.Forms

Public Class cFormClassPlus(Of T1 As {New, IMyCollObj(Of T4)}, _
                               T2 As {New, IMyTableCollPlus(Of T1, T4)}, _
                                  T3 As {New, IMyDlgForm(Of T1)}, _
                                  T4 As IComparable)
                                  Implements ILanguage

    Private ConnStr As String
    ''' <summary>
    ''' True while the collection has in-memory changes not yet saved; set by each successful
    ''' insert, edit or delete and cleared by Salva.
    ''' </summary>
    Protected mMod As Boolean = False
    ''' <summary>
    ''' True once a save has written changes during this session; exposed through Modificato and
    ''' used by BaseFormClosing to decide whether to offer applying them.
    ''' </summary>
    Protected mModificato As Boolean = False
    ''' <summary>
    ''' Set only when the user accepts the apply prompt in BaseFormClosing; exposed read-only to
    ''' callers through Applica.
    ''' </summary>
    Protected mApplica As Boolean = False
    ''' <summary>
    ''' When False, BaseFormClosing skips both the save prompt and the apply prompt.
    ''' </summary>
    Protected mExitSalva As Boolean = True
    Protected mDgw As DataGridView
    Private mSL As ToolStripStatusLabel
    Private mErrCarica As String
    Private mErrSalva As String
    Private mStringElimina As String
    Protected MyTableColl As New T2
    Protected mLang As cLanguage

    ''' <summary>
    ''' Default Italian texts; UpdateLanguage replaces them with entries from a loaded language and
    ''' keeps these whenever an entry is missing.
    ''' </summary>
    Protected mElSalva As String = "Elementi Salvati"
    Protected mMsgBoxCap As String = "Attenzione"
    Protected mMsgBoxTitle As String = "Messaggio"
    Protected mSalvare As String = "Salvare le modifiche prima di uscire?"
    Protected mApplicare As String = "Applicare le modifiche?"
    Protected mIdPresente As String = "ID già presente nella configurazione"
    Protected mPronto As String = "Pronto"

    Public Property MyTableCollection() As T2
        Get
            MyTableCollection = MyTableColl
        End Get
        Set(ByVal Value As T2)
            MyTableColl = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting the connection string also pushes it into the table collection and then calls the
    ''' CustomConnectionString hook, so a subclass can pass it on as well.
    ''' </summary>
    Public Property ConnectionString() As String
        Get
            ConnectionString = ConnStr
        End Get
        Set(ByVal Value As String)
            ConnStr = Value
            MyTableColl.ConnectionString = ConnStr
            CustomConnectionString(ConnStr)
        End Set
    End Property

    Public Property Applica() As Boolean
        Get
            Applica = mApplica
        End Get
        Protected Set(ByVal Value As Boolean)
            mApplica = Value
        End Set
    End Property

    Public Property ExitSalva() As Boolean
        Get
            ExitSalva = mExitSalva
        End Get
        Set(ByVal Value As Boolean)
            mExitSalva = Value
        End Set
    End Property

    Public ReadOnly Property Modificato() As Boolean
        Get
            Modificato = mModificato
        End Get
    End Property

    Public Property ErrCarica() As String
        Get
            ErrCarica = mErrCarica
        End Get
        Set(ByVal Value As String)
            mErrCarica = Value
        End Set
    End Property

    Public Property ErrSalva() As String
        Get
            ErrSalva = mErrSalva
        End Get
        Set(ByVal Value As String)
            mErrSalva = Value
        End Set
    End Property

    Public Property StringElimina() As String
        Get
            StringElimina = mStringElimina
        End Get
        Set(ByVal Value As String)
            mStringElimina = Value
        End Set
    End Property

    Public Property StatusLabel() As ToolStripStatusLabel
        Get
            StatusLabel = mSL
        End Get
        Set(ByVal Value As ToolStripStatusLabel)
            mSL = Value
        End Set
    End Property

    Public Property Dgw() As DataGridView
        Get
            Dgw = mDgw
        End Get
        Set(ByVal Value As DataGridView)
            mDgw = Value
        End Set
    End Property

    ''' <summary>
    ''' Saves the whole collection through T2.SalvaDati. On success the pending-change flag is moved
    ''' into mModificato, so a save with no prior edit leaves mModificato as it was. On failure the
    ''' collection's ExMessage is shown and mMod stays set.
    ''' </summary>
    Public Overridable Sub Salva(ByVal e As System.EventArgs)
        If MyTableColl.SalvaDati() = True Then
            StatusLabel.Text = mElSalva
            If mMod Then
                mModificato = True
            End If
            mMod = False
            CustomElementiSalvati()
        Else
            MsgBox(mErrSalva & " " & MyTableColl.ExMessage, MsgBoxStyle.Exclamation, mMsgBoxCap)
        End If
    End Sub

    ''' <summary>
    ''' Returns True and rebuilds the grid only when the collection loads; on failure it shows the
    ''' load error text followed by the collection's ExMessage and returns False.
    ''' </summary>
    Public Overridable Function CaricaDati() As Boolean
        CaricaDati = False
        If MyTableColl.CaricaDati() Then
            CaricaDati = True
            RefreshGrid()
        Else
            MsgBox(mErrCarica & " " & MyTableColl.ExMessage, MsgBoxStyle.Exclamation, mMsgBoxCap)
        End If
    End Function

    ''' <summary>
    ''' Called while the form closes. With pending changes it asks Yes/No/Cancel: Yes saves (a
    ''' failed save cancels the close), No closes without saving, and Cancel keeps the form open. If
    ''' anything was saved in this session, now or earlier, and the close goes ahead, it then asks
    ''' whether to apply and records a Yes in mApplica.
    ''' </summary>
    Public Overridable Sub BaseFormClosing(ByVal e As FormClosingEventArgs)
        If mExitSalva = False Then Exit Sub
        If mMod Then
            Select Case MsgBox(mSalvare, MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel + MsgBoxStyle.DefaultButton1, mMsgBoxTitle)
                Case MsgBoxResult.Yes
                    If MyTableColl.SalvaDati = True Then
                        CustomElementiSalvati()
                        mModificato = True
                    Else
                        e.Cancel = True
                        MsgBox(mErrSalva & " " & MyTableColl.ExMessage, MsgBoxStyle.Exclamation, mMsgBoxCap)
                    End If
                Case MsgBoxResult.Cancel
                    e.Cancel = True
            End Select
        End If
        If Me.mModificato AndAlso Not e.Cancel Then
            If MsgBox(mApplicare, MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton1, mMsgBoxTitle) = MsgBoxResult.Yes Then Me.mApplica = True
        End If
    End Sub

    ''' <summary>
    ''' Builds a blank item and dialog and lets CustomNuovo prepare both. It then shows the dialog
    ''' with MyShowDialog(True), the same argument Copia passes. Only OK reaches CustomNuovoOk,
    ''' which inserts the dialog's item.
    ''' </summary>
    Public Overridable Sub Nuovo(ByVal e As System.EventArgs)
        Dim obj As New T1
        Dim dlg As New T3
        CustomNuovo(obj, dlg)
        dlg.CustomObj = obj
        ' Without a language set, the dialog keeps its own texts.
        If mLang IsNot Nothing Then
            dlg.UpdateLanguage(mLang)
        End If
        If dlg.MyShowDialog(True) = DialogResult.OK Then
            CustomNuovoOk(dlg)
        End If
    End Sub

    ''' <summary>
    ''' Edits the selected item through a clone, so cancelling the dialog leaves the stored object
    ''' untouched; CustomModifica can veto the edit before the dialog opens.
    ''' </summary>
    Public Overridable Sub Modifica(ByVal e As System.EventArgs)
        Dim dlg As New T3
        Dim obj As T1
        Dim res As Boolean = False
        If Dgw.SelectedRows.Count > 0 Then
            obj = MyTableColl.Tipi.Item(IdRiga())
            If Not CustomModifica(obj, dlg) Then Exit Sub
            dlg.CustomObj = DirectCast(obj.Clone, T1)
            If mLang IsNot Nothing Then
                dlg.UpdateLanguage(mLang)
            End If
            If dlg.MyShowDialog(False) = DialogResult.OK Then
                ' Same key: the stored item is replaced by a fresh clone, so the dialog's object
                ' stays detached from the collection.
                If obj.Key.CompareTo(dlg.CustomObj.Key) = 0 Then
                    MyTableColl.Tipi.Item(IdRiga()) = DirectCast(dlg.CustomObj.Clone, T1)
                    RefreshGrid()
                    mMod = True
                Else
                    ' Changed key: a key already in use is refused and nothing changes. Otherwise
                    ' the old entry is removed and the edited copy is inserted under its new key;
                    ' the header hook sees the old object and the footer hook sees the new one.
                    If MyTableColl.Tipi.Contains(dlg.CustomObj.Key) Then
                        MsgBox(mIdPresente, MsgBoxStyle.Exclamation, mMsgBoxCap)
                    Else
                        CustomHeaderIdCambiato(obj)
                        MyTableColl.Tipi.Remove(obj.Key)
                        obj = DirectCast(dlg.CustomObj.Clone, T1)
                        MyTableColl.Inserisci(obj)
                        CustomFooterIdCambiato(obj)
                        RefreshGrid()
                        mMod = True
                    End If
                End If
                ' Reached on every OK, including the refused-key case.
                StatusLabel.Text = mPronto
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies the selected item: the dialog starts from a clone and CustomCopiaOk inserts the
    ''' result, so the copy needs a key not yet used or the insert is refused.
    ''' </summary>
    Public Overridable Sub Copia(ByVal e As System.EventArgs)
        Dim obj As New T1
        Dim dlg As New T3
        If Dgw.SelectedRows.Count > 0 Then
            obj = MyTableColl.Tipi.Item(IdRiga())
            CustomCopia(obj, dlg)
            dlg.CustomObj = DirectCast(obj.Clone, T1)
            If mLang IsNot Nothing Then
                dlg.UpdateLanguage(mLang)
            End If
            If dlg.MyShowDialog(True) = DialogResult.OK Then
                CustomCopiaOk(dlg)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Deletes the selected item once CustomElimina allows it and the user confirms.
    ''' CustomFooterEliminato runs before CustomEliminato, so it still finds the item in the
    ''' collection.
    ''' </summary>
    Public Overridable Sub Elimina(ByVal e As System.EventArgs)
        Dim obj As T1

        If Dgw.SelectedRows.Count > 0 Then
            obj = MyTableColl.Tipi.Item(IdRiga())
            If Not CustomElimina(obj) Then Exit Sub
            If MsgBox(mStringElimina, MsgBoxStyle.Question + MsgBoxStyle.YesNo, mMsgBoxTitle) = MsgBoxResult.Yes Then
                CustomFooterEliminato(obj)
                CustomEliminato(obj)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the grid from all items and reselects the item that was selected before. It counts
    ''' one row for each AddToGrid result of 0 or more and none for a negative result, and a 0 marks
    ''' the row to reselect. Example: results 1, -1, 0 take rif from 1 to 2, leave it unchanged,
    ''' then set ref_rif = 1, so the second grid row is selected.
    ''' </summary>
    Protected Overridable Sub RefreshGrid()
        Dim oObj As T1
        Dim rif As Integer = 1
        Dim ref_Id As T4
        Dim ref_rif As Integer = -1
        Dim res As Integer
        If Not mDgw Is Nothing Then
            ' Read before Rows.Clear, which drops the selection.
            ref_Id = IdRiga()
            Dgw.Rows.Clear()
            For Each oObj In MyTableColl.Tipi.Values
                res = AddToGrid(oObj, ref_Id)
                AddToGridFooter(oObj, res)
                If res = 0 Then
                    ref_rif = rif - 1
                    rif += 1
                ElseIf res > 0 Then
                    rif += 1
                End If
            Next
            If ref_rif >= 0 Then Dgw.Rows.Item(ref_rif).Selected = True
        End If
    End Sub

    ''' <summary>
    ''' Takes the value of the first selected cell as the item key, so the grid must expose the key
    ''' there. With no selected row it returns T4's default value, Nothing.
    ''' </summary>
    Private Function IdRiga() As T4
        If Dgw.SelectedRows.Count > 0 Then
            IdRiga = CType(Dgw.SelectedCells.Item(0).Value, T4)
        End If
    End Function

    ''' <summary>
    ''' Inserts the dialog's own object, not a clone. Inserisci returns a negative value on a
    ''' duplicate key, which is reported without setting mMod, and the grid is rebuilt either way.
    ''' </summary>
    Protected Overridable Sub CustomNuovoOk(ByVal fNI As T3)
        Dim obj As New T1
        obj = fNI.CustomObj
        If MyTableColl.Inserisci(obj) < 0 Then
            MsgBox(mIdPresente, MsgBoxStyle.Exclamation, mMsgBoxCap)
        Else
            mMod = True
        End If
        RefreshGrid()
        StatusLabel.Text = mPronto
    End Sub

    ''' <summary>
    ''' Same steps as CustomNuovoOk, but it can be overridden on its own for copies.
    ''' </summary>
    Protected Overridable Sub CustomCopiaOk(ByVal fNI As T3)
        Dim obj As New T1
        obj = fNI.CustomObj
        If MyTableColl.Inserisci(obj) < 0 Then
            MsgBox(mIdPresente, MsgBoxStyle.Exclamation, mMsgBoxCap)
        Else
            mMod = True
        End If
        RefreshGrid()
        StatusLabel.Text = mPronto
    End Sub

    ''' <summary>
    ''' Default delete: removes the item by key, rebuilds the grid and marks the collection as
    ''' changed.
    ''' </summary>
    Protected Overridable Sub CustomEliminato(ByVal myObj As T1)
        MyTableColl.Tipi.Remove(myObj.Key)
        RefreshGrid()
        StatusLabel.Text = mPronto
        mMod = True
    End Sub

    ''' <summary>
    ''' A subclass adds the row for myObj and returns the value RefreshGrid counts: negative when no
    ''' row is added, and 0 for the row to reselect, where str is the key selected before the
    ''' refresh.
    ''' </summary>
    Protected Overridable Function AddToGrid(ByVal myObj As T1, ByVal str As T4) As Integer
    End Function

    Protected Overridable Sub CustomElementiSalvati()

    End Sub

    Protected Overridable Sub CustomNuovo(ByVal MyCollObj As T1, ByVal fNI As T3)

    End Sub

    ''' <summary>
    ''' Returning False makes Modifica stop before the dialog opens.
    ''' </summary>
    Protected Overridable Function CustomModifica(ByVal MyCollObj As T1, ByVal fNI As T3) As Boolean
        CustomModifica = True
    End Function

    Protected Overridable Sub CustomCopia(ByVal MyCollObj As T1, ByVal fNI As T3)

    End Sub

    Protected Overridable Sub CustomHeaderIdCambiato(ByVal MyCollObj As T1)

    End Sub

    Protected Overridable Sub CustomFooterIdCambiato(ByVal MyCollObj As T1)

    End Sub

    Protected Overridable Sub CustomFooterEliminato(ByVal MyCollObj As T1)

    End Sub

    ''' <summary>
    ''' Returning False makes Elimina stop without asking the user.
    ''' </summary>
    Protected Overridable Function CustomElimina(ByVal MyCollObj As T1) As Boolean
        CustomElimina = True
    End Function

    Protected Overridable Sub CustomConnectionString(ByVal iStr As String)
    End Sub

    ''' <summary>
    ''' Called after AddToGrid for every item with its result, even when no row was added.
    ''' </summary>
    Protected Overridable Sub AddToGridFooter(ByVal myObj As T1, ByVal result As Integer)

    End Sub

    ''' <summary>
    ''' Keeps Lang for dialogs opened later and reloads the texts. CercaVoce falls back to the
    ''' Generali section and then to the current text, so missing entries keep the built-in wording.
    ''' ErrCarica, ErrSalva and StringElimina are not touched here and come only from their
    ''' properties.
    ''' </summary>
    Public Overridable Sub UpdateLanguage(ByVal Lang As cLanguage) Implements ILanguage.UpdateLanguage
        mLang = Lang
        If Lang.SetSection("cFormClassPlus") Then
            mElSalva = Lang.CercaVoce("ElSalva", mElSalva)
            mSalvare = Lang.CercaVoce("Salvare", mSalvare)
            mApplicare = Lang.CercaVoce("Applicare", mApplicare)
            mIdPresente = Lang.CercaVoce("IdPresente", mIdPresente)
        End If
        If Lang.SetSection("Generali") Then
            mMsgBoxCap = Lang.CercaVoce("MsgBoxCap", mMsgBoxCap)
            mMsgBoxTitle = Lang.CercaVoce("MsgBoxTitle", mMsgBoxTitle)
            mPronto = Lang.CercaVoce("Pronto", mPronto)
        End If
    End Sub

End Class
