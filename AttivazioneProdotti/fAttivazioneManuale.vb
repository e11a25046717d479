' Lets an operator manually check a serial key against the AttProdotti table, compute an
' activation key from it and a 20-character activation password, and record the activation.
' ControllaProdotto fills shared flags (existence, activation state, licence version) that both
' the check button and the compute button read right after calling it. Computing a key sets
' mCalcolata, which the closing handler reads to warn the user until a successful registration
' clears it. RegistraAttivazione marks an unactivated row as activated with name, company and
' timestamp. Database errors are not thrown to callers but passed back as False plus the text in
' mExMessage.
Imports System.Data.SqlClient

Public Class fAttivazioneManuale
    Dim ConnStr As String = "Data Source=db.example;Initial Catalog=AttivazioneProdotti;User ID=AppUser;Password=<password>"
    ''' <summary>
    ''' Holds the message of the last exception caught by either database method, appended to the
    ''' error message boxes.
    ''' </summary>
    Dim mExMessage As String
    Dim mEsiste As Boolean = False
    ''' <summary>
    ''' Starts True so that a serial with no unactivated row is treated as already activated.
    ''' </summary>
    Dim mAttivato As Boolean = True
    ''' <summary>
    ''' True between computing a key and registering it, and read by the closing handler.
    ''' </summary>
    Dim mCalcolata As Boolean = False
    Dim mVersione As String = ""

    Private Sub besci_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles besci.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Checks run in order and stop at the first failure; mVersione is tested only after
    ''' ControllaProdotto has had the chance to set it from the Licenza column.
    ''' </summary>
    Private Sub bAK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bAK.Click
        If tbSK.Text.Trim.Length = 0 Then
            MsgBox("Inserire la Serial Key.", MsgBoxStyle.Information, "Attenzione")
            Exit Sub
        End If

        If Not ControllaProdotto(tbSK.Text.Trim) Then
            MsgBox("Errore nel controllo del numero di serie e della versione. " & mExMessage, MsgBoxStyle.Exclamation, "Attenzione")
            Exit Sub
        End If

        If Not mEsiste Then
            MsgBox("Numero di serie inesistente.", MsgBoxStyle.Exclamation, "Attenzione")
            Exit Sub
        End If

        If mAttivato Then
            MsgBox("Numero di serie già attivato.", MsgBoxStyle.Exclamation, "Attenzione")
            Exit Sub
        End If

        If mVersione = "" Then
            MsgBox("Versione non valida", MsgBoxStyle.Exclamation, "Attenzione")
            Exit Sub
        End If

        ' Four boxes of 5 characters give 20, e.g. "ABCDE" & "FGHIJ" & "KLMNO" & "PQRST"; trimming
        ' is per box, so spaces inside a box still count toward the length.
        Dim cPA As String = tbPA1.Text.Trim & tbPA2.Text.Trim & tbPA3.Text.Trim & tbPA4.Text.Trim
        If cPA.Length <> 20 Then
            MsgBox("La password di attivazione deve essere di 20 caratteri", MsgBoxStyle.Information, "Attenzione")
            Exit Sub
        End If

        Dim cAtt As New cAttivazione
        ' The password is uppercased before use, so lowercase input produces the same key.
        Dim cAK As String = cAtt.GeneraChiaveAttivazione(tbSK.Text.Trim, cPA.ToUpper, mVersione)
        lAK.Text = cAK
        mCalcolata = True
    End Sub

    Private Sub fAttivazioneManuale_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Asks only when a key was computed and not yet registered; answering No sets Cancel and
        ' keeps the form open.
        If mCalcolata Then
            Dim cFermati As MsgBoxResult = MsgBox("L'attivazione non è stata registrata. Uscire comunque?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Attenzione")
            If cFermati = MsgBoxResult.No Then
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub fAttivazioneManuale_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        lAK.Text = ""
    End Sub

    ''' <summary>
    ''' Returns False only when opening the connection or running the query fails; "not found" and
    ''' "already activated" come back through mEsiste and mAttivato, so callers check the return
    ''' value first and the flags after.
    ''' </summary>
    Private Function ControllaProdotto(ByVal NumSerie As String) As Boolean
        Dim LastCmd As String = ""
        ControllaProdotto = True

        ' Resetting the flags before each query keeps a previous serial's result from carrying
        ' over.
        mEsiste = False
        mAttivato = True

        Using connessione As New SqlConnection(ConnStr)
            Try
                connessione.Open()
            Catch ex As Exception
                mExMessage = ex.Message
                Return False
            End Try
            Try
                Dim objData As New DataSet
                Dim myAdp As New System.Data.SqlClient.SqlDataAdapter

                LastCmd = "Select * from AttProdotti where NumSerie=@NumSerie"
                myAdp.SelectCommand = New SqlCommand(LastCmd, connessione)
                myAdp.SelectCommand.Parameters.AddWithValue("@NumSerie", NumSerie)
                myAdp.Fill(objData, "Attiva")

                Dim cRow As DataRow
                ' Any matching row marks the serial as existing; one row with Attivato false is
                ' enough to clear mAttivato, and the last such row supplies the version.
                For Each cRow In objData.Tables("Attiva").Rows
                    mEsiste = True
                    If Not CBool(cRow("Attivato")) Then
                        mAttivato = False
                        mVersione = cRow("Licenza").ToString
                    End If
                Next
            Catch ex As Exception
                mExMessage = ex.Message
                Return False
            End Try
        End Using

    End Function

    Private Sub bControlla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bControlla.Click
        If tbSK.Text.Trim.Length = 0 Then
            MsgBox("Inserire la Serial Key.", MsgBoxStyle.Information, "Attenzione")
            Exit Sub
        End If

        If Not ControllaProdotto(tbSK.Text.Trim) Then
            MsgBox("Errore nel controllo del numero di serie. " & mExMessage, MsgBoxStyle.Exclamation, "Attenzione")
            Exit Sub
        End If

        If Not mEsiste Then
            MsgBox("Numero di serie inesistente.", MsgBoxStyle.Exclamation, "Attenzione")
            Exit Sub
        End If

        If mAttivato Then
            MsgBox("Numero di serie già attivato.", MsgBoxStyle.Exclamation, "Attenzione")
            Exit Sub
        End If

        MsgBox("Numero di serie corretto e da attivare.", MsgBoxStyle.Information, "Attiva Prodotto")
    End Sub

    Private Sub bReg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bReg.Click
        If tbSK.Text.Trim.Length = 0 Then
            MsgBox("Inserire la Serial Key.", MsgBoxStyle.Information, "Attenzione")
            Exit Sub
        End If
        If tbNome.Text.Trim.Length = 0 Then
            MsgBox("Inserire il campo Nome.", MsgBoxStyle.Information, "Attenzione")
            Exit Sub
        End If
        If Not RegistraAttivazione(tbSK.Text.Trim, tbNome.Text.Trim, tbAzienda.Text.Trim) Then
            MsgBox("Errore nella registrazione dell'attivazione. " & mExMessage, MsgBoxStyle.Exclamation, "Attenzione")
            Exit Sub
        End If
        MsgBox("Registrazione effettuata.", MsgBoxStyle.Information, "Attiva Prodotto")
        ' Cleared only after a successful registration, so closing no longer asks for
        ' confirmation.
        mCalcolata = False
    End Sub

    Private Function RegistraAttivazione(ByVal NumSerie As String, ByVal Nome As String, ByVal Azienda As String) As Boolean
        Dim LastCmd As String
        Dim cora As String = ""
        RegistraAttivazione = True

        Using connessione As New SqlConnection(ConnStr)
            Try
                connessione.Open()
            Catch ex As Exception
                mExMessage = ex.Message
                Return False
            End Try
            Try
                Dim objData As New DataSet
                Dim myAdp As New System.Data.SqlClient.SqlDataAdapter

                ' Only unactivated rows are selected; if none match, no update runs and the
                ' function still returns True.
                LastCmd = "Select * from AttProdotti where NumSerie=@NumSerie and Attivato=0"
                myAdp.SelectCommand = New SqlCommand(LastCmd, connessione)
                myAdp.SelectCommand.Parameters.AddWithValue("@NumSerie", NumSerie)
                myAdp.Fill(objData, "Attiva")

                Dim cRow As DataRow
                For Each cRow In objData.Tables("Attiva").Rows
                    cora = Now.ToString("yyyy-dd-MM HH:mm:ss").Replace(".", ":")
                    ' Single quotes in name and company are doubled so they stay inside the string
                    ' literals; repeating Attivato=0 in the where clause keeps a row activated in
                    ' the meantime from being updated again.
                    LastCmd = "Update AttProdotti set Nome='" & Nome.Replace("'", "''") & "', Azienda='" & Azienda.Replace("'", "''") & "', Attivato=1, DataAttivazione='" & cora & "' where NumSerie=@NumSerie and Attivato=0"
                    Dim cmd As New SqlCommand(LastCmd, connessione)
                    cmd.CommandType = CommandType.Text
                    cmd.Parameters.AddWithValue("@NumSerie", NumSerie)
                    cmd.ExecuteNonQuery()
                    ' Leaves after the first row; the update statement itself already covers every
                    ' matching row.
                    Exit For
                Next
            Catch ex As Exception
                mExMessage = ex.Message
                Return False
            End Try
        End Using
    End Function

    ''' <summary>
    ''' When a box reaches 5 characters focus moves to the next one, so the password can be typed in
    ''' one go.
    ''' </summary>
    Private Sub tbPA1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbPA1.TextChanged
        If tbPA1.Text.Length = 5 Then
            tbPA2.Focus()
        End If
    End Sub

    Private Sub tbPA3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbPA3.TextChanged
        If tbPA3.Text.Length = 5 Then
            tbPA4.Focus()
        End If
    End Sub

    Private Sub tbPA2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbPA2.TextChanged
        If tbPA2.Text.Length = 5 Then
            tbPA3.Focus()
        End If
    End Sub
End Class
