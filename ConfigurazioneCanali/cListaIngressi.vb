Imports System.Data.SqlClient

''' <summary>
''' The inputs as the running program and the web pages use them: the configuration of
''' ConfCanali plus the latest readings, which CaricaActValues takes from ValoriAttuali
''' (written by the acquisition on each reading, same database).
''' </summary>
<Serializable()> _
Public Class cListaIngressi
    Inherits cConfCanali

    ''' <summary>
    ''' Inputs missing from ValoriAttuali keep their values and stay not Valido.
    ''' </summary>
    Public Function CaricaActValues() As Boolean
        Try
            Using cnn As New SqlConnection(mConnStr)
                cnn.Open()
                Using Comm As New SqlCommand("SELECT VA_ID, VA_Valore, VA_ComResult, VA_Tempo FROM ValoriAttuali", cnn), rd As SqlDataReader = Comm.ExecuteReader()
                    While rd.Read()
                        Dim id As String = rd.GetValue(0).ToString.Trim
                        If Not mTipi.Contains(id) Then Continue While
                        Dim p As cMainIngresso = mTipi(id)
                        Dim v As Single = CSng(rd.GetValue(1))
                        p.AnalogValue = v
                        If p.TipoIngresso = cIngresso.TIPO_INGRESSO.DIGITALE Then p.DigitalValue = CByte(v)
                        p.ComResult = CInt(rd.GetValue(2))
                        If p.DataLogger AndAlso Not rd.IsDBNull(3) Then p.UltimoScarico = CDate(rd.GetValue(3))
                        p.Valido = True
                    End While
                End Using
            End Using
            Return True
        Catch ex As Exception
            mExMessage = ex.Message
            Return False
        End Try
    End Function

End Class
