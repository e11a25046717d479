' Manages a serial-attached GSM modem through standard AT commands and exchanges SMS with one
' remote telephone number. Every public operation sends a fixed command sequence, each step
' through InviaComando, which writes a command and collects reply lines into mDataArrival until an
' expected token appears. ReadSMS lists all stored messages and turns them into cSMSD9111 objects.
' ReadAlarms then parses the ones from TelephoneNumber into the per-channel alarm arrays and
' deletes the messages it handled. SetDigitalOutput and SendReset send text commands to that
' number. Each operation has two overloads: one opens and closes its own port from the stored
' settings, and one reuses a port the caller already opened.
Imports System.IO.Ports

Public Class cD9111

    ''' <summary>
    ''' These serial settings are read only by the overloads that open their own port; the overloads
    ''' taking a SerialPort ignore them. mTimeout is applied as the port's ReadTimeout in
    ''' milliseconds.
    ''' </summary>
    Private mPorta As String = "COM1"
    Private mBaudRate As Integer = 38400
    Private mComParity As Parity = Parity.None
    Private mDataBits As Integer = 8
    Private mComStopBits As StopBits = StopBits.One
    Private mTimeout As Integer = 10000
    ''' <summary>
    ''' This number is both the CMGS destination and the filter ReadAlarms uses to pick messages.
    ''' When it is Nothing, VB string concatenation turns it into an empty quoted number.
    ''' </summary>
    Private mTelephoneNumber As String

    ''' <summary>
    ''' Each array has elements 0 to 7, one per channel. ParseMessage fills the three alarm arrays.
    ''' The caller fills mDigitalOutput, and SetDigitalOutput reads it.
    ''' </summary>
    Private mAnalogHighAlarms(7) As Boolean
    Private mAnalogLowAlarms(7) As Boolean
    Private mDigitalAlarms(7) As Boolean
    Private mDigitalOutput(7) As Boolean

    ''' <summary>
    ''' Holds the concatenated reply text of the latest InviaComando call that read anything.
    ''' LeggiTuttiSms parses whatever is here, so it must run right after the CMGL command, with no
    ''' reading command in between.
    ''' </summary>
    Private mDataArrival As String = ""

    ''' <summary>
    ''' ReadSMS replaces this list with a new instance on every call. A list obtained earlier
    ''' through MsgList therefore keeps its old contents.
    ''' </summary>
    Private mMsgList As New List(Of cSMSD9111)

    ''' <summary>
    ''' Holds the last error seen by any operation. It is overwritten on each failure and never
    ''' cleared on success, so it only describes a call that returned False or a negative code.
    ''' </summary>
    Private mMyEx As New Exception

    ''' <summary>
    ''' ReadAlarms sets these flags when at least one analog or digital alarm message was parsed
    ''' during that call.
    ''' </summary>
    Private mMsgAnalog As Boolean = False
    Private mMsgDigital As Boolean = False

    ''' <summary>
    ''' Tells the caller which kind of message ParseMessage recognised. PS_NONE covers both
    ''' unrecognised and too-short text.
    ''' </summary>
    Public Enum PARSE_RESULT
        PS_NONE = 0
        PS_ANALOG_ALARM = 1
        PS_DIGITAL_ALARM = 2
    End Enum

    Public ReadOnly Property MsgList() As List(Of cSMSD9111)
        Get
            Return mMsgList
        End Get
    End Property

    Public ReadOnly Property MsgAnalog() As Boolean
        Get
            Return mMsgAnalog
        End Get
    End Property

    Public ReadOnly Property MsgDigital() As Boolean
        Get
            Return mMsgDigital
        End Get
    End Property

    Public Property TelephoneNumber() As String
        Get
            Return mTelephoneNumber
        End Get
        Set(ByVal value As String)
            mTelephoneNumber = value
        End Set
    End Property

    Public Property Porta() As String
        Get
            Return mPorta
        End Get
        Set(ByVal value As String)
            mPorta = value
        End Set
    End Property

    Public Property BaudRate() As Integer
        Get
            Return mBaudRate
        End Get
        Set(ByVal value As Integer)
            mBaudRate = value
        End Set
    End Property

    Public Property ComParity() As Parity
        Get
            Return mComParity
        End Get
        Set(ByVal value As Parity)
            mComParity = value
        End Set
    End Property

    Public Property DataBits() As Integer
        Get
            Return mDataBits
        End Get
        Set(ByVal value As Integer)
            mDataBits = value
        End Set
    End Property

    Public Property ComStopBits() As StopBits
        Get
            Return mComStopBits
        End Get
        Set(ByVal value As StopBits)
            mComStopBits = value
        End Set
    End Property

    Public Property Timeout() As Integer
        Get
            Return mTimeout
        End Get
        Set(ByVal value As Integer)
            mTimeout = value
        End Set
    End Property

    Public ReadOnly Property MyEx() As Exception
        Get
            Return mMyEx
        End Get
    End Property

    ''' <summary>
    ''' Declared Default, so an instance can be indexed directly, as in obj(3). Out-of-range indexes
    ''' return False instead of throwing.
    ''' </summary>
    Default Public ReadOnly Property AnalogHighAlarms(ByVal index As Integer) As Boolean
        Get
            If index > -1 And index < 8 Then
                Return mAnalogHighAlarms(index)
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' Exposes the same flags as 0 or 1. The setter stores any non-zero byte as True and silently
    ''' ignores indexes outside 0 to 7.
    ''' </summary>
    Public Property AnalogHighAlarmsByte(ByVal index As Integer) As Byte
        Get
            If index > -1 And index < 8 Then
                Return Bool2Byte(mAnalogHighAlarms(index))
            Else
                Return 0
            End If
        End Get
        Set(ByVal value As Byte)
            If index > -1 And index < 8 Then
                If value = 0 Then
                    mAnalogHighAlarms(index) = False
                Else
                    mAnalogHighAlarms(index) = True
                End If
            End If
        End Set
    End Property

    Public ReadOnly Property AnalogLowAlarms(ByVal index As Integer) As Boolean
        Get
            If index > -1 And index < 8 Then
                Return mAnalogLowAlarms(index)
            Else
                Return False
            End If
        End Get
    End Property

    Public Property AnalogLowAlarmsByte(ByVal index As Integer) As Byte
        Get
            If index > -1 And index < 8 Then
                Return Bool2Byte(mAnalogLowAlarms(index))
            Else
                Return 0
            End If
        End Get
        Set(ByVal value As Byte)
            If index > -1 And index < 8 Then
                If value = 0 Then
                    mAnalogLowAlarms(index) = False
                Else
                    mAnalogLowAlarms(index) = True
                End If
            End If
        End Set
    End Property

    Public ReadOnly Property DigitalAlarms(ByVal index As Integer) As Boolean
        Get
            If index > -1 And index < 8 Then
                Return mDigitalAlarms(index)
            Else
                Return False
            End If
        End Get
    End Property

    Public Property DigitalAlarmsByte(ByVal index As Integer) As Byte
        Get
            If index > -1 And index < 8 Then
                Return Bool2Byte(mDigitalAlarms(index))
            Else
                Return 0
            End If
        End Get
        Set(ByVal value As Byte)
            If index > -1 And index < 8 Then
                If value = 0 Then
                    mDigitalAlarms(index) = False
                Else
                    mDigitalAlarms(index) = True
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' The caller sets outputs here before SetDigitalOutput sends them. Writes outside 0 to 7 are
    ''' dropped.
    ''' </summary>
    Public Property DigitalOutput(ByVal index As Integer) As Boolean
        Get
            If index > -1 And index < 8 Then
                Return mDigitalOutput(index)
            Else
                Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            If index > -1 And index < 8 Then
                mDigitalOutput(index) = value
            End If
        End Set
    End Property

    Public Property DigitalOutputByte(ByVal index As Integer) As Byte
        Get
            If index > -1 And index < 8 Then
                Return Bool2Byte(mDigitalOutput(index))
            Else
                Return 0
            End If
        End Get
        Set(ByVal value As Byte)
            If index > -1 And index < 8 Then
                If value = 0 Then
                    mDigitalOutput(index) = False
                Else
                    mDigitalOutput(index) = True
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns False only when an exception occurs, with the error kept in mMyEx. Unrecognised text
    ''' still returns True, with res set to PS_NONE. The message type is taken from characters 1 to
    ''' 3, so the first character is ignored.
    ''' </summary>
    Public Function ParseMessage(ByVal msg As String, ByRef res As PARSE_RESULT) As Boolean
        Dim retValue As Boolean = True

        Try
            res = PARSE_RESULT.PS_NONE

            ' Text of three characters or fewer cannot hold a type code, so it is reported as
            ' PS_NONE without error.
            If msg.Length <= 3 Then GoTo fine

            Dim tipo As String = msg.Substring(1, 3)
            Select Case tipo

                Case "CHS"
                    res = PARSE_RESULT.PS_ANALOG_ALARM

                    ' Reads the eight characters at positions 5 to 12, one per channel. For
                    ' example, "H-L-----" sets high on channel 0 and low on channel 2, and clears
                    ' both flags on the other six channels. Text shorter than 13 characters throws
                    ' here before any channel changes, but res is already PS_ANALOG_ALARM.
                    Dim str As String = msg.Substring(5, 8)
                    For i As Integer = 0 To 7
                        Select Case str.Substring(i, 1)
                            Case "H"
                                mAnalogHighAlarms(i) = True
                                mAnalogLowAlarms(i) = False
                            Case "L"
                                mAnalogHighAlarms(i) = False
                                mAnalogLowAlarms(i) = True
                            Case Else
                                mAnalogHighAlarms(i) = False
                                mAnalogLowAlarms(i) = False
                        End Select
                    Next

                Case "Swi"
                    res = PARSE_RESULT.PS_DIGITAL_ALARM

                    ' Splits on ':' and expects fields 1 to 8 to describe channels 0 to 7. A field
                    ' starting with "Clos" sets that channel's alarm.
                    Dim vet() As String = msg.Split(":".ToCharArray)

                    For i As Integer = 0 To 7

                        ' If there are fewer than nine fields, or a field is shorter than four
                        ' characters, this throws partway through. Channels already processed keep
                        ' their new values, and the method returns False.
                        Select Case vet(i + 1).Substring(0, 4)
                            Case "Clos"
                                mDigitalAlarms(i) = True
                            Case Else
                                mDigitalAlarms(i) = False
                        End Select

                    Next

                ' Any other type code leaves res at PS_NONE and returns True.
                Case Else
                    GoTo fine

            End Select

        Catch ex As Exception
            ' Jumping to fine from inside the Try still returns retValue, so every exit path goes
            ' through the single return.
            mMyEx = ex
            retValue = False
        End Try

fine:
        Return retValue

    End Function

    ''' <summary>
    ''' Fails immediately, with a message in mMyEx, if the configured port name is not present on
    ''' the machine. A failure in LeggiTuttiSms still lets the closing "END" be sent, but the result
    ''' is False.
    ''' </summary>
    Public Function ReadSMS() As Boolean
        Dim retValue As Boolean = True

        Dim cmd As String = ""
        ' The list is reset before the port check, so even a failed call leaves MsgList empty.
        mMsgList = New List(Of cSMSD9111)
        If Not My.Computer.Ports.SerialPortNames.Contains(mPorta) Then
            retValue = False
            mMyEx = New Exception("Porta inesistente")
            GoTo fine
        End If

        Try
            ' The Using block disposes, and so closes, the port on every exit, including the GoTo
            ' jumps out of it.
            Using comPort As SerialPort = My.Computer.Ports.OpenSerialPort(mPorta, mBaudRate, mComParity, mDataBits, mComStopBits)
                ' The sequence is: ATZ reset, ATE0 echo off, AT+CMGF=1 text mode, then the list
                ' command. The 50 ms pauses space out the commands.
                If InviaComando("ATZ" & Chr(13), 4, "OK", mTimeout, comPort) < 0 Then
                    retValue = False
                    GoTo fine
                End If
                Threading.Thread.Sleep(50)
                If InviaComando("ATE0" & Chr(13), 4, "OK", mTimeout, comPort) < 0 Then
                    retValue = False
                    GoTo fine
                End If
                Threading.Thread.Sleep(50)
                If InviaComando("AT+CMGF=1" & Chr(13), 4, "OK", mTimeout, comPort) < 0 Then
                    retValue = False
                    GoTo fine
                End If
                Threading.Thread.Sleep(50)

                ' numres -1 makes InviaComando read until "OK" appears anywhere in the accumulated
                ' reply, however long the message listing is.
                cmd = "AT+CMGL=" & Chr(34) & "ALL" & Chr(34) & Chr(13)
                If InviaComando(cmd, -1, "OK", mTimeout, comPort) < 0 Then
                    retValue = False
                    GoTo fine
                End If
                Threading.Thread.Sleep(50)

                ' Must follow the CMGL call directly, because it parses mDataArrival as that
                ' command left it.
                If Not LeggiTuttiSms() Then
                    retValue = False
                End If

                ' numres 0 makes InviaComando write "END" and return without waiting for any
                ' reply.
                If InviaComando("END", 0, "", mTimeout, comPort) < 0 Then
                    retValue = False
                    GoTo fine
                End If
                Threading.Thread.Sleep(50)
            End Using
        Catch ex As Exception
            retValue = False
            mMyEx = ex
        End Try

fine:
        Return retValue
    End Function

    ''' <summary>
    ''' Same sequence on a caller-owned port that is left open. No read timeout is set here, so the
    ''' port's own ReadTimeout applies.
    ''' </summary>
    Public Function ReadSMS(ByVal icomPort As SerialPort) As Boolean
        Dim retValue As Boolean = True

        Dim cmd As String = ""
        mMsgList = New List(Of cSMSD9111)

        Try

            If InviaComando("ATZ" & Chr(13), 4, "OK", icomPort) < 0 Then
                retValue = False
                GoTo fine
            End If
            Threading.Thread.Sleep(50)
            If InviaComando("ATE0" & Chr(13), 4, "OK", icomPort) < 0 Then
                retValue = False
                GoTo fine
            End If
            Threading.Thread.Sleep(50)
            If InviaComando("AT+CMGF=1" & Chr(13), 4, "OK", icomPort) < 0 Then
                retValue = False
                GoTo fine
            End If
            Threading.Thread.Sleep(50)

            cmd = "AT+CMGL=" & Chr(34) & "ALL" & Chr(34) & Chr(13)

            If InviaComando(cmd, -1, "OK", icomPort) < 0 Then
                retValue = False
                GoTo fine
            End If
            Threading.Thread.Sleep(50)

            If Not LeggiTuttiSms() Then
                retValue = False
            End If

            If InviaComando("END", 0, "", icomPort) < 0 Then
                retValue = False
                GoTo fine
            End If
            Threading.Thread.Sleep(50)

        Catch ex As Exception
            retValue = False
            mMyEx = ex
        End Try

fine:
        Return retValue
    End Function

    ''' <summary>
    ''' Returns 0 on success, -1 when ReadLine times out, and -2 on any other exception, storing the
    ''' exception in mMyEx. numres selects the wait rule: 0 means don't read, a negative value means
    ''' stop when res appears, and a positive value means also require at least numres accumulated
    ''' characters.
    ''' </summary>
    Private Function InviaComando(ByVal cmd As String, ByVal numres As Integer, ByVal res As String, ByVal itimeout As Integer, ByVal comPort As SerialPort) As Integer
        Dim retValue As Integer = 0
        Dim s As String = ""

        ' Sets the timeout for each ReadLine call, not for the whole exchange, so a device that
        ' keeps sending lines can extend the wait.
        comPort.ReadTimeout = itimeout
        comPort.Write(cmd)

        ' Write-only commands return before the Try, so a Write failure here propagates to the
        ' caller's own handler.
        If numres = 0 Then Return retValue

        Try
            Dim appS As String
            Do
                ' Lines are appended without their NewLine terminator. mDataArrival is updated
                ' after every line, so it holds the partial reply even if a later read times out.
                appS = comPort.ReadLine()
                If appS Is Nothing Then Exit Do
                s = s & appS
                mDataArrival = s

                ' Example with numres 4 and res "OK": the lines "ATZ\r" and "OK\r" build
                ' "ATZ\rOK\r", 7 characters that contain "OK", so the loop ends. With res "",
                ' IndexOf returns 0, so the loop ends as soon as numres characters have arrived.
                If numres < 0 Then
                    If s.IndexOf(res) >= 0 Then Exit Do
                Else
                    If s.Length < numres Then
                    Else
                        If s.IndexOf(res) >= 0 Then Exit Do
                    End If
                End If
                ' Pauses 100 ms between lines while the reply is not yet complete.
                Threading.Thread.Sleep(100)

            Loop
        Catch ex As TimeoutException
            ' A timeout is the usual result when the expected token never arrives, for example if
            ' the device answers with an error instead.
            retValue = -1
            mMyEx = ex
        Catch ex As Exception
            retValue = -2
            mMyEx = ex
        End Try

        Return retValue
    End Function

    ''' <summary>
    ''' Same as the overload above, but it leaves the caller's port ReadTimeout untouched.
    ''' </summary>
    Private Function InviaComando(ByVal cmd As String, ByVal numres As Integer, ByVal res As String, ByVal comPort As SerialPort) As Integer
        Dim retValue As Integer = 0
        Dim s As String = ""

        comPort.Write(cmd)

        If numres = 0 Then Return retValue

        Try
            Dim appS As String
            Do
                appS = comPort.ReadLine()
                If appS Is Nothing Then Exit Do
                s = s & appS
                mDataArrival = s

                If numres < 0 Then
                    If s.IndexOf(res) >= 0 Then Exit Do
                Else
                    If s.Length < numres Then
                    Else
                        If s.IndexOf(res) >= 0 Then Exit Do
                    End If
                End If
                Threading.Thread.Sleep(100)

            Loop
        Catch ex As TimeoutException
            retValue = -1
            mMyEx = ex
        Catch ex As Exception
            retValue = -2
            mMyEx = ex
        End Try

        Return retValue
    End Function

    ''' <summary>
    ''' Builds MsgList from the stored CMGL reply. It returns False on the first message that
    ''' cSMSD9111 fails to process, copies that object's error, and stops there. Messages before it
    ''' remain in the list.
    ''' </summary>
    Private Function LeggiTuttiSms() As Boolean
        Dim retValue As Boolean = True
        Dim separators() As String = {"+CMGL:"}
        ' Example: "\r+CMGL: 1,...\r+CMGL: 2,...\rOK\r" splits into three pieces, and pieces 1 and
        ' 2 are parsed. The last piece also carries the trailing "OK" text.
        Dim res() As String = mDataArrival.Split(separators, StringSplitOptions.RemoveEmptyEntries)
        If res.Length > 1 Then
            ' Element 0 is never handed to ProcessMessage. A reply with no "+CMGL:" header yields
            ' one piece or none, so the list stays empty and the method returns True.
            For i As Integer = 1 To res.Length - 1
                Dim sms As New cSMSD9111
                If Not sms.ProcessMessage(res(i)) Then
                    mMyEx = sms.MyEx
                    retValue = False
                    Exit For
                Else
                    mMsgList.Add(sms)
                End If
            Next
        End If
        Return retValue
    End Function

    ''' <summary>
    ''' Opens its own port and deletes the message in storage slot index. Here ATZ and ATE0 wait for
    ''' "OK" with no minimum length.
    ''' </summary>
    Public Function DeleteSMS(ByVal index As Integer) As Boolean
        Dim retValue As Boolean = True

        If Not My.Computer.Ports.SerialPortNames.Contains(mPorta) Then
            retValue = False
            mMyEx = New Exception("Porta inesistente")
            GoTo fine
        End If

        Try
            Using comPort As SerialPort = My.Computer.Ports.OpenSerialPort(mPorta, mBaudRate, mComParity, mDataBits, mComStopBits)
                If InviaComando("ATZ" & Chr(13), -1, "OK", mTimeout, comPort) < 0 Then
                    retValue = False
                    GoTo fine
                End If
                Threading.Thread.Sleep(50)
                If InviaComando("ATE0" & Chr(13), -1, "OK", mTimeout, comPort) < 0 Then
                    retValue = False
                    GoTo fine
                End If
                Threading.Thread.Sleep(50)
                ' For index 3 this sends "AT+CMGD=3" followed by CR. Text mode is not selected,
                ' because deletion works by slot number.
                If InviaComando("AT+CMGD=" & index.ToString & Chr(13), 4, "OK", mTimeout, comPort) < 0 Then
                    retValue = False
                    GoTo fine
                End If
                Threading.Thread.Sleep(50)

                If InviaComando("END", 0, "", mTimeout, comPort) < 0 Then
                    retValue = False
                    GoTo fine
                End If
                Threading.Thread.Sleep(50)
            End Using
        Catch ex As Exception
            retValue = False
            mMyEx = ex
        End Try

fine:
        Return retValue
    End Function

    ''' <summary>
    ''' Same as the overload above on a caller-owned port. The port stays open, and its own
    ''' ReadTimeout applies.
    ''' </summary>
    Public Function DeleteSMS(ByVal index As Integer, ByVal iComPort As SerialPort) As Boolean
        Dim retValue As Boolean = True

        Try

            If InviaComando("ATZ" & Chr(13), -1, "OK", iComPort) < 0 Then
                retValue = False
                GoTo fine
            End If
            Threading.Thread.Sleep(50)
            If InviaComando("ATE0" & Chr(13), -1, "OK", iComPort) < 0 Then
                retValue = False
                GoTo fine
            End If
            Threading.Thread.Sleep(50)
            If InviaComando("AT+CMGD=" & index.ToString & Chr(13), 4, "OK", iComPort) < 0 Then
                retValue = False
                GoTo fine
            End If
            Threading.Thread.Sleep(50)

            If InviaComando("END", 0, "", iComPort) < 0 Then
                retValue = False
                GoTo fine
            End If

        Catch ex As Exception
            retValue = False
            mMyEx = ex
        End Try

fine:
        Return retValue

    End Function

    ''' <summary>
    ''' Sends an SMS with the text "RESET" to TelephoneNumber. The steps are text mode, then AT+CMGS
    ''' with the quoted number, then the body terminated by Ctrl-Z, Chr(26), which ends the message
    ''' text.
    ''' </summary>
    Public Function SendReset() As Boolean
        Dim retValue As Boolean = True

        If Not My.Computer.Ports.SerialPortNames.Contains(mPorta) Then
            retValue = False
            mMyEx = New Exception("Porta inesistente")
            GoTo fine
        End If

        Try
            Using comPort As SerialPort = My.Computer.Ports.OpenSerialPort(mPorta, mBaudRate, mComParity, mDataBits, mComStopBits)
                If InviaComando("ATZ" & Chr(13), -1, "OK", mTimeout, comPort) < 0 Then
                    retValue = False
                    GoTo fine
                End If
                Threading.Thread.Sleep(50)
                If InviaComando("ATE0" & Chr(13), -1, "OK", mTimeout, comPort) < 0 Then
                    retValue = False
                    GoTo fine
                End If
                Threading.Thread.Sleep(50)
                If InviaComando("AT+CMGF=1" & Chr(13), 4, "OK", mTimeout, comPort) < 0 Then
                    retValue = False
                    GoTo fine
                End If
                Threading.Thread.Sleep(50)
                ' numres 1 with an empty res stops reading as soon as any non-empty line arrives.
                If InviaComando("AT+CMGS=" & Chr(34) & mTelephoneNumber & Chr(34) & Chr(13), 1, "", mTimeout, comPort) < 0 Then
                    retValue = False
                    GoTo fine
                End If
                Threading.Thread.Sleep(50)
                ' After the body it waits until the accumulated reply is at least two characters
                ' long and contains ">".
                If InviaComando("RESET" & Chr(26) & Chr(13), 2, ">", mTimeout, comPort) < 0 Then
                    retValue = False
                    GoTo fine
                End If
                Threading.Thread.Sleep(50)
                If InviaComando("END", 0, "", mTimeout, comPort) < 0 Then
                    retValue = False
                    GoTo fine
                End If
            End Using
        Catch ex As Exception
            retValue = False
            mMyEx = ex
        End Try

fine:
        Return retValue
    End Function

    ''' <summary>
    ''' Same as the overload above on a caller-owned port, which is left open.
    ''' </summary>
    Public Function SendReset(ByVal iComPort As SerialPort) As Boolean
        Dim retValue As Boolean = True

        Try
            If InviaComando("ATZ" & Chr(13), -1, "OK", iComPort) < 0 Then
                retValue = False
                GoTo fine
            End If
            Threading.Thread.Sleep(50)
            If InviaComando("ATE0" & Chr(13), -1, "OK", iComPort) < 0 Then
                retValue = False
                GoTo fine
            End If
            Threading.Thread.Sleep(50)
            If InviaComando("AT+CMGF=1" & Chr(13), 4, "OK", iComPort) < 0 Then
                retValue = False
                GoTo fine
            End If
            Threading.Thread.Sleep(50)
            If InviaComando("AT+CMGS=" & Chr(34) & mTelephoneNumber & Chr(34) & Chr(13), 1, "", iComPort) < 0 Then
                retValue = False
                GoTo fine
            End If
            Threading.Thread.Sleep(50)
            If InviaComando("RESET" & Chr(26) & Chr(13), 2, ">", iComPort) < 0 Then
                retValue = False
                GoTo fine
            End If
            Threading.Thread.Sleep(50)
            If InviaComando("END", 0, "", iComPort) < 0 Then
                retValue = False
                GoTo fine
            End If
            Threading.Thread.Sleep(50)
        Catch ex As Exception
            retValue = False
            mMyEx = ex
        End Try

fine:
        Return retValue
    End Function

    ''' <summary>
    ''' Sends the eight DigitalOutput flags as an SMS command to TelephoneNumber. It uses the same
    ''' text-mode and CMGS steps as SendReset. The port check comes before the bit string is built.
    ''' </summary>
    Public Function SetDigitalOutput() As Boolean
        Dim retValue As Boolean = True

        Dim s As String = ""

        If Not My.Computer.Ports.SerialPortNames.Contains(mPorta) Then
            retValue = False
            mMyEx = New Exception("Porta inesistente")
            GoTo fine
        End If
        ' Channel 0 comes first. For example, outputs 0 and 3 set gives "10010000", which is sent
        ' as "SET-DOP 10010000".
        For i As Integer = 0 To 7
            s = s & Bool2Binary(mDigitalOutput(i))
        Next

        Try
            Using comPort As SerialPort = My.Computer.Ports.OpenSerialPort(mPorta, mBaudRate, mComParity, mDataBits, mComStopBits)
                If InviaComando("ATZ" & Chr(13), -1, "OK", mTimeout, comPort) < 0 Then
                    retValue = False
                    GoTo fine
                End If
                Threading.Thread.Sleep(50)
                If InviaComando("ATE0" & Chr(13), -1, "OK", mTimeout, comPort) < 0 Then
                    retValue = False
                    GoTo fine
                End If
                Threading.Thread.Sleep(50)
                If InviaComando("AT+CMGF=1" & Chr(13), 4, "OK", mTimeout, comPort) < 0 Then
                    retValue = False
                    GoTo fine
                End If
                Threading.Thread.Sleep(50)
                If InviaComando("AT+CMGS=" & Chr(34) & TelephoneNumber & Chr(34) & Chr(13), 1, "", mTimeout, comPort) < 0 Then
                    retValue = False
                    GoTo fine
                End If
                Threading.Thread.Sleep(50)
                If InviaComando("SET-DOP " & s & Chr(26) & Chr(13), 2, ">", mTimeout, comPort) < 0 Then
                    retValue = False
                    GoTo fine
                End If
                Threading.Thread.Sleep(50)
                If InviaComando("END", 0, "", mTimeout, comPort) < 0 Then
                    retValue = False
                    GoTo fine
                End If
            End Using
        Catch ex As Exception
            retValue = False
            mMyEx = ex
        End Try

fine:
        Return retValue
    End Function

    ''' <summary>
    ''' Same as the overload above on a caller-owned port, which is left open.
    ''' </summary>
    Public Function SetDigitalOutput(ByVal iComPort As SerialPort) As Boolean
        Dim retValue As Boolean = True

        Dim s As String = ""

        For i As Integer = 0 To 7
            s = s & Bool2Binary(mDigitalOutput(i))
        Next

        Try
            If InviaComando("ATZ" & Chr(13), -1, "OK", iComPort) < 0 Then
                retValue = False
                GoTo fine
            End If
            Threading.Thread.Sleep(50)
            If InviaComando("ATE0" & Chr(13), -1, "OK", iComPort) < 0 Then
                retValue = False
                GoTo fine
            End If
            Threading.Thread.Sleep(50)
            If InviaComando("AT+CMGF=1" & Chr(13), 4, "OK", iComPort) < 0 Then
                retValue = False
                GoTo fine
            End If
            Threading.Thread.Sleep(50)
            If InviaComando("AT+CMGS=" & Chr(34) & TelephoneNumber & Chr(34) & Chr(13), 1, "", iComPort) < 0 Then
                retValue = False
                GoTo fine
            End If
            Threading.Thread.Sleep(50)
            If InviaComando("SET-DOP " & s & Chr(26) & Chr(13), 2, ">", iComPort) < 0 Then
                retValue = False
                GoTo fine
            End If
            Threading.Thread.Sleep(50)
            If InviaComando("END", 0, "", iComPort) < 0 Then
                retValue = False
                GoTo fine
            End If

        Catch ex As Exception
            retValue = False
            mMyEx = ex
        End Try

fine:
        Return retValue
    End Function

    ''' <summary>
    ''' Produces the 0 and 1 characters of the SET-DOP bit string.
    ''' </summary>
    Private Function Bool2Binary(ByVal b As Boolean) As String
        If b Then
            Return "1"
        Else
            Return "0"
        End If
    End Function

    ''' <summary>
    ''' Backs the *Byte properties, mapping True to 1 and False to 0.
    ''' </summary>
    Private Function Bool2Byte(ByVal b As Boolean) As Byte
        If b Then
            Return 1
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Reads all messages, then handles only those from TelephoneNumber. It updates the alarm
    ''' arrays and flags and deletes each message that was recognised. The first failing read, parse
    ''' or delete stops the loop and returns False. Earlier deletions and state changes stay in
    ''' place.
    ''' </summary>
    Public Function ReadAlarms() As Boolean
        Dim retValue As Boolean = True
        Dim obSms As cSMSD9111
        Dim r As PARSE_RESULT
        ' Clears the flags so they describe only this call.
        mMsgAnalog = False
        mMsgDigital = False

        ' ReadSMS has already closed its port, so each DeleteSMS below opens the port again for
        ' every message.
        If Not ReadSMS() Then
            retValue = False
            GoTo fine
        End If

        Try
            For Each obSms In mMsgList
                ' Messages are processed in list order, so when several alarms of one kind arrive,
                ' the arrays end up holding the values of the last one parsed.
                If obSms.TelephoneNumber = mTelephoneNumber Then
                    If Not ParseMessage(obSms.Body, r) Then
                        retValue = False
                        GoTo fine
                    End If
                    Select Case r
                        Case PARSE_RESULT.PS_ANALOG_ALARM
                            mMsgAnalog = True
                        Case PARSE_RESULT.PS_DIGITAL_ALARM
                            mMsgDigital = True
                    End Select

                    ' Messages ParseMessage did not recognise stay in modem storage.
                    If r <> PARSE_RESULT.PS_NONE Then
                        ' Deleting sends only a modem command and does not change mMsgList, so the
                        ' For Each enumeration remains valid.
                        If Not DeleteSMS(obSms.MemSlot) Then
                            retValue = False
                            GoTo fine
                        End If
                    End If
                End If
            Next

        Catch ex As Exception
            retValue = False
            mMyEx = ex
        End Try

fine:
        Return retValue
    End Function

    ''' <summary>
    ''' Works like the overload above on a caller-owned port, with two differences. MsgAnalog and
    ''' MsgDigital are not cleared first, so they keep any earlier True values. Every message from
    ''' TelephoneNumber is deleted, whether or not it was recognised.
    ''' </summary>
    Public Function ReadAlarms(ByVal iComPort As SerialPort) As Boolean
        Dim retValue As Boolean = True
        Dim obSms As cSMSD9111
        Dim r As PARSE_RESULT

        If Not ReadSMS(iComPort) Then
            retValue = False
            GoTo fine
        End If

        Try
            For Each obSms In mMsgList
                If obSms.TelephoneNumber = mTelephoneNumber Then
                    If Not ParseMessage(obSms.Body, r) Then
                        retValue = False
                        GoTo fine
                    End If
                    Select Case r
                        Case PARSE_RESULT.PS_ANALOG_ALARM
                            mMsgAnalog = True
                        Case PARSE_RESULT.PS_DIGITAL_ALARM
                            mMsgDigital = True
                    End Select

                    ' Reuses the same open port for each deletion, so no reopening takes place
                    ' between messages.
                    If Not DeleteSMS(obSms.MemSlot, iComPort) Then
                        retValue = False
                        GoTo fine
                    End If
                End If
            Next

        Catch ex As Exception
            retValue = False
            mMyEx = ex
        End Try

fine:
        Return retValue
    End Function
End Class
