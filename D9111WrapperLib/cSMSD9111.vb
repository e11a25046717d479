Imports CALRAVEL
Public Class cSMSD9111
    Private mTelephoneNumber As String = ""
    Private mArrivalData As String = "" 'not used in code below
    Private mStatus As String = "" '"REC" = "REC UNREAD" = Unread; "REC READ" = Read; "STO SENT" = Sent
    Private mBody As String = ""
    Private mMemSlot As Integer '1-10 1-50
    Private mStringMessage As String = "" 'not used in code below
    Private mMyEx As Exception = Nothing
    ReadOnly Property MyEx As Exception
        Get
            Return mMyEx
        End Get
    End Property
    ReadOnly Property TelephoneNumber As String
        Get
            Return mTelephoneNumber
        End Get
    End Property
    ReadOnly Property ArrivalData As String
        Get
            Return mArrivalData
        End Get
    End Property
    ReadOnly Property Status As String
        Get
            Return mStatus
        End Get
    End Property
    ReadOnly Property Body As String
        Get
            Return mBody
        End Get
    End Property
    ReadOnly Property MemSlot As Integer
        Get
            Return mMemSlot
        End Get
    End Property
    Public Sub New()

    End Sub
    ''' <summary>
    ''' The Boolean result is discarded here, so a failed parse shows only through MyEx being set.
    ''' </summary>
    Public Sub New(msg As String)
        ProcessMessage(msg)
    End Sub
    ''' <summary>
    ''' Fills the fields from one message; on any error it stores the exception in MyEx and returns
    ''' False, and fields assigned before the error keep their new values.
    ''' </summary>
    Function ProcessMessage(msg As String) As Boolean

        Try
            ProcessMessage = True
            ' Splitting on the double quote puts quoted values at odd indexes and everything after
            ' the fourth quote at index 4; fewer than four quotes throws, and the Catch handles
            ' it.
            Dim args As String() = msg.Split(Chr(34))
            ' The text before the first quote must convert to an integer, or parsing stops here.
            mMemSlot = CInt(args(0))
            mStatus = args(1)
            mTelephoneNumber = args(3)
            mBody = args(4)

            ' Strips a trailing CR "OK" CR, so CR "Hi" CR "OK" CR becomes CR "Hi".
            If Microsoft.VisualBasic.Right(mBody, 4) = vbCr + "OK" + vbCr Then mBody = mBody.Substring(0, mBody.Length - 4)
        Catch ex As Exception
            mMyEx = ex
            Return False
        End Try

    End Function

End Class
