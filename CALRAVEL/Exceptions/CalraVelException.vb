Imports System
Imports System.Runtime.InteropServices
Imports System.Runtime.CompilerServices
Imports System.Security.Permissions

Namespace Exceptions

''' <summary>
''' Classe Base Exceptions Gestite da PRITAVIK DAC
''' </summary>
Public Class CALRAVELException
    Inherits Exception

    ''' <summary>
    ''' Default message string
    ''' </summary>
    Private Const Default_Message As String = "PRITAVIK DAC Unknown Error"

    'Member variable

    ''' <summary>
    ''' Codice dell'Errore
    ''' </summary>
    Private _errorCode As CALRAVEL_ERR
    ''' <summary>
    ''' Backs the overridden Message. The text handed to the base constructor is not what callers
    ''' read.
    ''' </summary>
    Private _message As String

    ''' <summary>
    ''' Codice dell'Errore
    ''' </summary>
    Public ReadOnly Property ErrCode() As CALRAVEL_ERR
        Get
            ErrCode = _errorCode
        End Get
    End Property

    ''' <summary>
    ''' Returns name of the error message.
    ''' </summary>
    Public Overrides ReadOnly Property Message() As String
        Get
            Message = _message
        End Get
    End Property

    ''' <summary>
    ''' Ricava la Stringa di Errore in linguaggio cancan (yu-hu)
    ''' </summary>
    ''' <param name="ErrorCode">Codice Errore</param>
    Public Shared Function ErrCodeMessage(ByVal ErrorCode As CALRAVEL_ERR) As String
        ' Passes a single empty string, so no detail line is appended. Codes without their own
        ' case fall back to Default_Message.
        Return ErrCodeMessage(ErrorCode, "")
    End Function
    ''' <summary>
    ''' Ricava la Stringa di Errore in linguaggio cancan (yu-hu)
    ''' </summary>
    ''' <param name="ErrorCode">Codice Errore</param>
    Public Shared Function ErrCodeMessage(ByVal ErrorCode As CALRAVEL_ERR, ByVal ParamArray Params() As String) As String
        ' Params(0) must not be Nothing whenever Params is non-empty, because every branch reads
        ' its Length. Only Params(0) is used.
        Dim strRet As String

        Select Case ErrorCode
            Case CALRAVEL_ERR.ERR_COMM_CONNECTION_TIMEOUT
                strRet = "Connection Timeout"
                ' Example: ERR_COMM_CONNECTION_TIMEOUT with "COM3" gives "Connection Timeout", a
                ' new line, then "(COM3)". With "" only the first line is returned.
                If Params.Length > 0 AndAlso Params(0).Length > 0 Then
                    strRet += System.Environment.NewLine + "(" + Params(0) + ")"
                End If
            Case CALRAVEL_ERR.ERR_COMM_DEATH_DEVICE
                strRet = "Unsupported Device"
                If Params.Length > 0 AndAlso Params(0).Length > 0 Then
                    strRet += System.Environment.NewLine + "(" + Params(0) + ")"
                End If
            Case CALRAVEL_ERR.ERR_COMM_DEATH_NODE
                strRet = "Unsupported Node"
                If Params.Length > 0 AndAlso Params(0).Length > 0 Then
                    strRet += System.Environment.NewLine + "(" + Params(0) + ")"
                End If
            Case CALRAVEL_ERR.ERR_COMM_DEATH_DRIVER
                strRet = "Unsupported Driver "
                If Params.Length > 0 AndAlso Params(0).Length > 0 Then
                    strRet += System.Environment.NewLine + "(" + Params(0) + ")"
                End If
            Case CALRAVEL_ERR.ERR_COMM_DEATH_VAR
                strRet = "Unsupported Variable"
                If Params.Length > 0 AndAlso Params(0).Length > 0 Then
                    ' Only the variable case labels its detail as an address.
                    strRet += System.Environment.NewLine + "(address: " + Params(0) + ")"
                End If
            Case CALRAVEL_ERR.ERR_COMM_INVALID_ARGUMENT
                strRet = "Unsupported value"
                If Params.Length > 0 AndAlso Params(0).Length > 0 Then
                    strRet += System.Environment.NewLine + "(" + Params(0) + ")"
                End If
            Case CALRAVEL_ERR.ERR_COMM_DISCONNECTED
                strRet = "Device disconnected"
                If Params.Length > 0 AndAlso Params(0).Length > 0 Then
                    strRet += System.Environment.NewLine + "(" + Params(0) + ")"
                End If

            ' Codes without their own case use a non-empty Params(0) as the whole message.
            Case Else
                If Params.Length > 0 AndAlso Params(0).Length > 0 Then
                    strRet = Params(0)
                Else
                    strRet = Default_Message
                End If
        End Select
        Return strRet
    End Function

    ''' <summary>
    ''' Initializes a new instance of the CALRAVELException class.
    ''' Initializes a new instance of the class.
    ''' </summary>
    Public Sub New()
        ' Leaves ErrCode at ERR_DOTNET.
        Me.New(Default_Message, Nothing)
    End Sub
    ''' <summary>
    ''' Initializes a new instance of the CALRAVELException class.
    ''' </summary>
    ''' <param name="message">Message</param>
    Public Sub New(ByVal message As String)
        Me.New(message, Nothing)
    End Sub

    ''' <summary>
    ''' Initializes a new instance of the CALRAVELException class.
    ''' </summary>
    ''' <param name="innerException">Exception to copy</param>
    Public Sub New(ByVal innerException As Exception)
        ' The cast makes Nothing pick the (String, Exception) overload rather than the one taking
        ' a CALRAVEL_ERR. The message then comes from innerException.
        Me.New(CType(Nothing, String), innerException)
    End Sub

    ''' <summary>
    ''' Initializes a new instance of the CALRAVELException class.
    ''' </summary>
    ''' <param name="ErrorCode">Codice d'errore</param>
    Public Sub New(ByVal ErrorCode As CALRAVEL_ERR, ByVal ParamArray Params() As String)
        ' The chained call sets ERR_DOTNET and a default message, both overwritten just below.
        Me.New(Default_Message, Nothing)
        'Update code and message
        Me._errorCode = ErrorCode
        Me._message = CALRAVELException.ErrCodeMessage(ErrorCode, Params)

    End Sub

    ''' <summary>
    ''' Initializes a new instance of the CALRAVELException class.
    ''' </summary>
    ''' <param name="errorCode">ErrorCode</param>
    Public Sub New(ByVal errorCode As CALRAVEL_ERR)
        ' Same as the ParamArray form with no detail text.
        Me.New(Default_Message, Nothing)
        'Update code and message
        Me._errorCode = errorCode
        Me._message = CALRAVELException.ErrCodeMessage(errorCode)
    End Sub

    ''' <summary>
    ''' Initializes a new instance of the CALRAVELException class.
    ''' </summary>
    ''' <param name="errorCode">Codice d'errore</param>
    ''' <param name="innerException">Exception to copy</param>
    Public Sub New(ByVal errorCode As CALRAVEL_ERR, ByVal innerException As Exception)
        ' The chained call has already put innerException.Message, or Default_Message when
        ' innerException is Nothing, into _message. Example: ERR_COMM_DISCONNECTED with inner text
        ' "x" gives "Device disconnected - x".
        Me.New(CType(Nothing, String), innerException)
        Me._errorCode = errorCode
        Me._message = CALRAVELException.ErrCodeMessage(errorCode) & " - " & Me._message

    End Sub

    ''' <summary>
    ''' Initializes a new instance of the CALRAVELException class.
    ''' </summary>
    ''' <param name="message">Message</param>
    ''' <param name="innerException">Exception to copy</param>
    Public Sub New(ByVal message As String, ByVal innerException As Exception)
        ' The base receives the inner exception. Its Message text may also be used for _message,
        ' below.
        MyBase.New(message, innerException)
        ' Precedence is a non-empty message, then the inner exception's message, then
        ' Default_Message.
        If Not message Is Nothing AndAlso message.Length > 0 Then
            Me._message = message
        ElseIf Not innerException Is Nothing Then
            Me._message = innerException.Message
        Else
            Me._message = Default_Message
        End If

        ' Every constructor passes through here. The ones that take a code replace this value
        ' afterwards.
        Me._errorCode = CALRAVEL_ERR.ERR_DOTNET
    End Sub

End Class

End Namespace
