' Holds the settings for automatic status sending: the mail and SMS flags, a schedule that is
' either periodic or at a daily time, and a separate blog schedule. All of them are stored as
' named string properties through cGen. CaricaDati reads every key into the fields in a fixed
' order, and SalvaDati writes them back in the same order with the same key names. Both stop at
' the first failing key and leave its reason in ExMessage. Scaduto and ScadutoBlog use the loaded
' fields to decide whether a send is due. The Aggiorna methods stamp one last-send time and write
' only that key, so ConnectionString must be set and CaricaDati called first, or the fields keep
' their construction-time defaults.
Imports ClassiGen

Public Class cGestioneInvioStato
    ''' <summary>
    ''' Text copied from cGen when a read or write fails. It is never cleared, so after a later
    ''' success it still holds the old failure.
    ''' </summary>
    Private mExMessage As String
    Private mConnectionString As String
    Private mAbilitaInvio As Boolean = False
    Private mMail As Boolean = False
    Private mSms As Boolean = False
    Private mPeriodo As Boolean = False
    ''' <summary>
    ''' Interval in hours for periodic mode, used by Scaduto with AddHours. Zero or a negative value
    ''' turns periodic sending off.
    ''' </summary>
    Private mIntervallo As Integer = 0
    ''' <summary>
    ''' Only the hour and minute matter: Scaduto rebuilds today's scheduled moment from
    ''' mOra.ToString("HH:mm") and ignores the date part.
    ''' </summary>
    Private mOra As Date = Now
    Private mBlog As Boolean = False
    Private mIDBlog As Integer = 0
    ''' <summary>
    ''' Blog interval in minutes, used by ScadutoBlog with AddMinutes. Zero or a negative value
    ''' means the blog is never due.
    ''' </summary>
    Private mBlogIntervallo As Integer = 0
    ''' <summary>
    ''' Not exposed as a property. It changes only through CaricaDati and AggiornaUltimoInvio, and
    ''' it drives both branches of Scaduto.
    ''' </summary>
    Private mUltimoInvio As Date = Now
    Private mBlogUltimoInvio As DateTime = Now
    ''' <summary>
    ''' Set only from a caller-supplied date in AggiornaUltimoInvioOkBlog. ScadutoBlog does not read
    ''' it.
    ''' </summary>
    Private mBlogUltimoInvioOk As DateTime = Now

    ReadOnly Property ExMessage() As String
        Get
            Return mExMessage
        End Get
    End Property

    Property ConnectionString() As String
        Get
            Return mConnectionString
        End Get
        Set(ByVal iString As String)
            mConnectionString = iString
        End Set
    End Property

    Property AbilitaInvio() As Boolean
        Get
            Return mAbilitaInvio
        End Get
        Set(ByVal ib As Boolean)
            mAbilitaInvio = ib
        End Set
    End Property

    Property Mail() As Boolean
        Get
            Return mMail
        End Get
        Set(ByVal ib As Boolean)
            mMail = ib
        End Set
    End Property

    Property Sms() As Boolean
        Get
            Return mSms
        End Get
        Set(ByVal ib As Boolean)
            mSms = ib
        End Set
    End Property

    Property Periodo() As Boolean
        Get
            Return mPeriodo
        End Get
        Set(ByVal ib As Boolean)
            mPeriodo = ib
        End Set
    End Property

    Property Intervallo() As Integer
        Get
            Return mIntervallo
        End Get
        Set(ByVal ii As Integer)
            mIntervallo = ii
        End Set
    End Property

    Property Ora() As DateTime
        Get
            Return mOra
        End Get
        Set(ByVal id As Date)
            mOra = id
        End Set
    End Property

    Property Blog() As Boolean
        Get
            Return mBlog
        End Get
        Set(ByVal ib As Boolean)
            mBlog = ib
        End Set
    End Property

    Property IDBlog() As Integer
        Get
            Return mIDBlog
        End Get
        Set(ByVal ii As Integer)
            mIDBlog = ii
        End Set
    End Property

    Property BlogIntervallo() As Integer
        Get
            Return mBlogIntervallo
        End Get
        Set(ByVal ii As Integer)
            mBlogIntervallo = ii
        End Set
    End Property

    ''' <summary>
    ''' Read-only because it should change only by loading or through AggiornaUltimoInvioBlog, which
    ''' also persists it.
    ''' </summary>
    ReadOnly Property BlogUltimoInvio() As Date
        Get
            Return mBlogUltimoInvio
        End Get
    End Property

    ReadOnly Property BlogUltimoInvioOk() As Date
        Get
            Return mBlogUltimoInvioOk
        End Get
    End Property

    ''' <summary>
    ''' Each key is read into cTest through LeggiProprieta, where a negative result means failure.
    ''' On failure ExMessage is copied, the function returns False and the later keys are not read,
    ''' so their fields keep their earlier values. Text is parsed in one of three ways: booleans
    ''' with CBool, numbers after an IsNumeric check, and dates from the Int64 text written by
    ''' SalvaDati.
    ''' </summary>
    Public Function CaricaDati() As Boolean
        Dim mGen As New cGen
        Dim mRitorno As Boolean
        Dim cTest As String

        With mGen
            .ConnectionString = mConnectionString

            mRitorno = True

            ' cTest is cleared before each read so that text left over from an earlier key cannot
            ' be parsed as this one.
            cTest = ""
            If .LeggiProprieta("AbInvioStato", cTest) < 0 Then
                mExMessage = .ExMessage
                mRitorno = False
            Else
                Try
                    ' CBool accepts the "True"/"False" text that SalvaDati writes, and also
                    ' numeric text ("0" gives False, any other number gives True). Anything else
                    ' throws and is caught as False.
                    mAbilitaInvio = CBool(cTest)
                Catch ex As Exception
                    mAbilitaInvio = False
                End Try
                cTest = ""
                If .LeggiProprieta("InvioMailStato", cTest) < 0 Then
                    mExMessage = .ExMessage
                    mRitorno = False
                Else
                    Try
                        mMail = CBool(cTest)
                    Catch ex As Exception
                        mMail = False
                    End Try
                    cTest = ""
                    If .LeggiProprieta("InvioSmsStato", cTest) < 0 Then
                        mExMessage = .ExMessage
                        mRitorno = False
                    Else
                        Try
                            mSms = CBool(cTest)
                        Catch ex As Exception
                            mSms = False
                        End Try
                        cTest = ""
                        If .LeggiProprieta("StatoPeriodo", cTest) < 0 Then
                            mExMessage = .ExMessage
                            mRitorno = False
                        Else
                            Try
                                mPeriodo = CBool(cTest)
                            Catch ex As Exception
                                mPeriodo = False
                            End Try
                            cTest = ""
                            If .LeggiProprieta("StatoIntervallo", cTest) < 0 Then
                                mExMessage = .ExMessage
                                mRitorno = False
                            Else
                                If IsNumeric(cTest) Then
                                    ' CInt rounds fractional text that IsNumeric accepts, with
                                    ' banker's rounding: "2.5" becomes 2 and "3.5" becomes 4.
                                    mIntervallo = CInt(cTest)
                                Else
                                    mIntervallo = 0
                                End If
                                cTest = ""
                                If .LeggiProprieta("StatoOra", cTest) < 0 Then
                                    mExMessage = .ExMessage
                                    mRitorno = False
                                Else
                                    If IsNumeric(cTest) Then
                                        ' FromBinary reverses the ToBinary text written by
                                        ' SalvaDati, so the stored instant and its DateTime kind
                                        ' come back unchanged.
                                        mOra = System.DateTime.FromBinary(CLng(cTest))
                                    Else
                                        ' With no stored time, the daily send time becomes the
                                        ' time of day at which the data was loaded.
                                        mOra = Now
                                    End If
                                    cTest = ""
                                    If .LeggiProprieta("StatoUltimoInvio", cTest) < 0 Then
                                        mExMessage = .ExMessage
                                        mRitorno = False
                                    Else
                                        If IsNumeric(cTest) Then
                                            mUltimoInvio = System.DateTime.FromBinary(CLng(cTest))
                                        Else
                                            ' With no stored last send, the schedule counts as
                                            ' just sent: periodic mode then waits a full interval,
                                            ' and daily mode skips today's slot if it has already
                                            ' passed.
                                            mUltimoInvio = Now
                                        End If

                                        cTest = ""
                                        If .LeggiProprieta("InvioBlog", cTest) < 0 Then
                                            mExMessage = .ExMessage
                                            mRitorno = False
                                        Else
                                            Try
                                                mBlog = CBool(cTest)
                                            Catch ex As Exception
                                                mBlog = False
                                            End Try
                                            cTest = ""
                                            If .LeggiProprieta("IDBlog", cTest) < 0 Then
                                                mExMessage = .ExMessage
                                                mRitorno = False
                                            Else
                                                If IsNumeric(cTest) Then
                                                    mIDBlog = CInt(cTest)
                                                Else
                                                    mIDBlog = 0
                                                End If
                                                cTest = ""
                                                If .LeggiProprieta("BlogIntervallo", cTest) < 0 Then
                                                    mExMessage = .ExMessage
                                                    mRitorno = False
                                                Else
                                                    If IsNumeric(cTest) Then
                                                        mBlogIntervallo = CInt(cTest)
                                                    Else
                                                        mBlogIntervallo = 0
                                                    End If

                                                    cTest = ""
                                                    If .LeggiProprieta("BlogUltimoInvio", cTest) < 0 Then
                                                        mExMessage = .ExMessage
                                                        mRitorno = False
                                                    Else
                                                        If IsNumeric(cTest) Then
                                                            mBlogUltimoInvio = System.DateTime.FromBinary(CLng(cTest))
                                                        Else
                                                            ' Same fallback as StatoUltimoInvio: a fresh store
                                                            ' makes the blog wait a full BlogIntervallo before
                                                            ' it is first due.
                                                            mBlogUltimoInvio = Now
                                                        End If

                                                        cTest = ""
                                                        If .LeggiProprieta("BlogUltimoInvioOk", cTest) < 0 Then
                                                            mExMessage = .ExMessage
                                                            mRitorno = False
                                                        Else
                                                            If IsNumeric(cTest) Then
                                                                mBlogUltimoInvioOk = System.DateTime.FromBinary(CLng(cTest))
                                                            Else
                                                                mBlogUltimoInvioOk = Now
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End With

        Return mRitorno
    End Function

    ''' <summary>
    ''' Writes the keys in CaricaDati's order. Unlike LeggiProprieta's numeric code, ScriviProprieta
    ''' returns a Boolean. Writing stops at the first failure, but the keys already written stay
    ''' written, so the store can end up partly updated.
    ''' </summary>
    Public Function SalvaDati() As Boolean
        Dim mGen As New cGen
        Dim mRitorno As Boolean = True

        With mGen
            .ConnectionString = mConnectionString

            ' Booleans are saved through ToString as "True"/"False", which CaricaDati turns back
            ' into booleans with CBool.
            If Not .ScriviProprieta("AbInvioStato", mAbilitaInvio.ToString) Then
                mExMessage = .ExMessage
                mRitorno = False
            Else
                If Not .ScriviProprieta("InvioMailStato", mMail.ToString) Then
                    mExMessage = .ExMessage
                    mRitorno = False
                Else
                    If Not .ScriviProprieta("InvioSmsStato", mSms.ToString) Then
                        mExMessage = .ExMessage
                        mRitorno = False
                    Else
                        If Not .ScriviProprieta("StatoPeriodo", mPeriodo.ToString) Then
                            mExMessage = .ExMessage
                            mRitorno = False
                        Else
                            If Not .ScriviProprieta("StatoIntervallo", mIntervallo.ToString) Then
                                mExMessage = .ExMessage
                                mRitorno = False
                            Else
                                ' Dates are saved as the decimal text of ToBinary, so IsNumeric
                                ' accepts them on load and FromBinary restores them exactly.
                                If Not .ScriviProprieta("StatoOra", mOra.ToBinary.ToString) Then
                                    mExMessage = .ExMessage
                                    mRitorno = False
                                Else
                                    If Not .ScriviProprieta("StatoUltimoInvio", mUltimoInvio.ToBinary.ToString) Then
                                        mExMessage = .ExMessage
                                        mRitorno = False
                                    Else
                                        If Not .ScriviProprieta("InvioBlog", mBlog.ToString) Then
                                            mExMessage = .ExMessage
                                            mRitorno = False
                                        Else
                                            If Not .ScriviProprieta("IDBlog", mIDBlog.ToString) Then
                                                mExMessage = .ExMessage
                                                mRitorno = False
                                            Else
                                                If Not .ScriviProprieta("BlogIntervallo", mBlogIntervallo.ToString) Then
                                                    mExMessage = .ExMessage
                                                    mRitorno = False
                                                Else
                                                    If Not .ScriviProprieta("BlogUltimoInvio", mBlogUltimoInvio.ToBinary.ToString) Then
                                                        mExMessage = .ExMessage
                                                        mRitorno = False
                                                    Else
                                                        If Not .ScriviProprieta("BlogUltimoInvioOk", mBlogUltimoInvioOk.ToBinary.ToString) Then
                                                            mExMessage = .ExMessage
                                                            mRitorno = False
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End With

        Return mRitorno
    End Function

    ''' <summary>
    ''' Nothing is due unless AbilitaInvio is set. In periodic mode a send is due once more than
    ''' Intervallo hours have passed since the last send. For example, with the last send at 08:00
    ''' and Intervallo 6, it is due from just after 14:00. The Mail and Sms flags are not checked
    ''' here.
    ''' </summary>
    Public Function Scaduto() As Boolean
        Dim mRitorno As Boolean = False

        If mAbilitaInvio Then
            If mPeriodo Then
                If mIntervallo > 0 Then
                    If Now.CompareTo(mUltimoInvio.AddHours(mIntervallo)) > 0 Then
                        mRitorno = True
                    End If
                End If
            Else
                ' Daily mode: a send is due once today's scheduled moment has passed and the last
                ' send came before it. For example, with Ora at 18:30, the last send yesterday and
                ' now at 18:45, it is due. After AggiornaUltimoInvio at 18:45 it stays not due
                ' until 18:30 tomorrow.
                Dim mDataOra As Date

                Try
                    ' Today's date is formatted with the application culture's short date pattern,
                    ' the time is appended as "HH:mm", and CDate parses the result back. If that
                    ' parse throws, Exit Function returns the default False.
                    mDataOra = CDate(Now.ToString(My.Application.Culture.DateTimeFormat.ShortDatePattern) & " " & mOra.ToString("HH:mm"))
                Catch ex As Exception
                    Exit Function
                End Try

                ' Both comparisons are strict, so a last send at exactly 18:30, or a check at
                ' exactly 18:30:00, does not count.
                If mUltimoInvio.CompareTo(mDataOra) < 0 AndAlso Now.CompareTo(mDataOra) > 0 Then
                    mRitorno = True
                End If
            End If
        End If

        Return mRitorno
    End Function

    ''' <summary>
    ''' Call this after a send to restart the schedule. The in-memory time is set to Now before the
    ''' write, so Scaduto in this instance sees the new time even when the write fails and False is
    ''' returned.
    ''' </summary>
    Public Function AggiornaUltimoInvio() As Boolean
        Dim mGen As New cGen
        Dim mRitorno As Boolean

        With mGen
            .ConnectionString = mConnectionString
            mRitorno = True
            mUltimoInvio = Now
            If Not .ScriviProprieta("StatoUltimoInvio", mUltimoInvio.ToBinary.ToString) Then
                mExMessage = .ExMessage
                mRitorno = False
            End If
        End With

        Return mRitorno
    End Function

    ''' <summary>
    ''' Gated by AbilitaInvio rather than the Blog flag. It is due once more than BlogIntervallo
    ''' minutes have passed since mBlogUltimoInvio: with the last send at 10:00 and an interval of
    ''' 15, it is due just after 10:15.
    ''' </summary>
    Public Function ScadutoBlog() As Boolean
        Dim mRitorno As Boolean = False
        If mAbilitaInvio Then
            If mBlogIntervallo > 0 Then
                If Now.CompareTo(mBlogUltimoInvio.AddMinutes(mBlogIntervallo)) > 0 Then
                    mRitorno = True
                End If
            End If
        End If
        Return mRitorno
    End Function

    ''' <summary>
    ''' Same pattern as AggiornaUltimoInvio for the blog key: memory is updated first, then only
    ''' BlogUltimoInvio is written, so the next ScadutoBlog waits a full BlogIntervallo from now.
    ''' </summary>
    Public Function AggiornaUltimoInvioBlog() As Boolean
        Dim mGen As New cGen
        Dim mRitorno As Boolean

        With mGen
            .ConnectionString = mConnectionString
            mRitorno = True
            mBlogUltimoInvio = Now
            If Not .ScriviProprieta("BlogUltimoInvio", mBlogUltimoInvio.ToBinary.ToString) Then
                mExMessage = .ExMessage
                mRitorno = False
            End If
        End With

        Return mRitorno
    End Function

    ''' <summary>
    ''' Unlike the other Aggiorna methods, this one stores the caller's date instead of Now. That
    ''' keeps it separate from the attempt time in BlogUltimoInvio, which is what ScadutoBlog uses.
    ''' Only BlogUltimoInvioOk is written, and the in-memory value changes even if the write fails.
    ''' </summary>
    Public Function AggiornaUltimoInvioOkBlog(ByVal iDate As Date) As Boolean
        Dim mGen As New cGen
        Dim mRitorno As Boolean

        With mGen
            .ConnectionString = mConnectionString
            mRitorno = True
            mBlogUltimoInvioOk = iDate
            If Not .ScriviProprieta("BlogUltimoInvioOk", mBlogUltimoInvioOk.ToBinary.ToString) Then
                mExMessage = .ExMessage
                mRitorno = False
            End If
        End With

        Return mRitorno
    End Function
End Class
