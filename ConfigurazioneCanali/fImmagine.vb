Imports ClassiBase

''' <summary>
''' Shows the picture of an input's location (file NomeFile), scaled to the window.
''' </summary>
Public Class fImmagine
    Implements ILanguage

    Private mNomeFile As String = ""
    Private mIDIngresso As String = ""
    Private mErrImm As String = "Impossibile caricare l'immagine: "

    Public Property NomeFile() As String
        Get
            Return mNomeFile
        End Get
        Set(ByVal value As String)
            mNomeFile = value
        End Set
    End Property
    Public Property IDIngresso() As String
        Get
            Return mIDIngresso
        End Get
        Set(ByVal value As String)
            mIDIngresso = value
            Text = value
        End Set
    End Property

    ''' <summary>
    ''' A missing or unreadable file leaves the picture empty and shows why in place of it.
    ''' </summary>
    Public Function CaricaImmagine() As Boolean
        Try
            Using fs As New IO.FileStream(mNomeFile, IO.FileMode.Open, IO.FileAccess.Read)
                pbImmagine.Image = New Bitmap(Image.FromStream(fs))
            End Using
            lErrore.Visible = False
            Return True
        Catch ex As Exception
            pbImmagine.Image = Nothing
            lErrore.Text = mErrImm & ex.Message
            lErrore.Visible = True
            Return False
        End Try
    End Function

    Public Sub UpdateLanguage(ByVal Lang As cLanguage) Implements ILanguage.UpdateLanguage
        If Lang.SetSection("fImmagine") Then mErrImm = Lang.CercaVoce("ErrImm", mErrImm)
    End Sub

End Class
