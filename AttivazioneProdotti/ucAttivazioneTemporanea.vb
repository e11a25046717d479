''' <summary>
''' User control that follows a 30-day trial counted from InstallTime. Start checks the trial and
''' then lets Timer1 re-check on every tick. As the remaining days fall to 15, 5 and 1, it opens a
''' single reminder form. When the trial is invalid, it stops the timer and raises Scaduto. If the
''' reminder closes with OK, it raises Attiva and Timer2 runs one product activation, which stops
''' the checks when it succeeds. The language set through UpdateLanguage is passed on to the forms
''' it creates later.
''' </summary>
Public Class ucAttivazioneTemporanea
    Implements ClassiBase.ILanguage
    Private mLang As ClassiBase.cLanguage
    Property InstallTime() As Date
        Get
            InstallTime = mInstallTime
        End Get
        Set(ByVal Value As Date)
            mInstallTime = Value
        End Set
    End Property
    Private mInstallTime As Date
    Property SoftwareKey() As String
        Get
            SoftwareKey = mSoftwareKey
        End Get
        Set(ByVal Value As String)
            mSoftwareKey = Value
        End Set
    End Property
    Private mSoftwareKey As String
    Public Sub Start()
        Dim i As Integer
        If ControllaProva(mInstallTime, i) Then
            ' Flags mark thresholds not yet reached. With i = 20 all three are set. With i = 10
            ' only m5Exp and m1Exp are set, so the 15-day notice never appears.
            If i > 15 Then m15Exp = True
            If i > 5 Then m5Exp = True
            If i > 1 Then m1Exp = True

            Me.Timer1.Enabled = True
        Else
            Me.Timer1.Enabled = False
            RaiseEvent Scaduto()
        End If
    End Sub
    Public Sub MyStop()
        Me.Timer1.Enabled = False
    End Sub
    Private Sub ControllaAttivazione()
        Dim i As Integer
        If ControllaProva(mInstallTime, i) Then
            ' Clearing each flag when its threshold is crossed means each notice shows at most
            ' once per Start.
            If m15Exp AndAlso i <= 15 Then m15Exp = False : ApriMsg(15)
            If m5Exp AndAlso i <= 5 Then m5Exp = False : ApriMsg(5)
            If m1Exp AndAlso i <= 1 Then m1Exp = False : ApriMsg(1)
        Else
            Me.Timer1.Enabled = False
            ' The open reminder is closed before Scaduto is raised.
            If Not MyF Is Nothing Then MyF.Close()
            RaiseEvent Scaduto()
        End If
    End Sub
    Public Shared Function ControllaProva(ByVal iInstallTime As Date, ByRef i As Integer) As Boolean
        ' An install time in the future also counts as an invalid trial.
        If iInstallTime > Now Then Return False
        If iInstallTime.AddDays(30) < Now Then Return False
        ' Days truncates to whole days. Installed 25.5 days ago gives 4.5 days left, so i = 4.
        i = iInstallTime.AddDays(30).Subtract(Now).Days
        Return True
    End Function
    Private Sub ApriMsg(ByVal i As Integer)
        ' Only one reminder form exists at a time. A later threshold just updates its Days value.
        If MyF Is Nothing Then
            MyF = New fAttivazioneTemporanea
            MyF.Days = i
            If Not mLang Is Nothing Then MyF.UpdateLanguage(mLang)
            MyF.StartPosition = FormStartPosition.CenterScreen
            MyF.Show()
            MyF.Refresh()
        Else
            MyF.Days = i
            MyF.Refresh()
        End If
    End Sub
    Private WithEvents MyF As fAttivazioneTemporanea
    Private Sub MyF_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyF.FormClosing
        If MyF.DialogResult = Windows.Forms.DialogResult.OK Then
            RaiseEvent Attiva()
            ' Activation runs on a later Timer2 tick instead of inside this closing handler.
            Me.Timer2.Enabled = True
        End If
        ' Cleared so the next ApriMsg creates a new form.
        MyF = Nothing
    End Sub
    Private m15Exp As Boolean = False
    Private m5Exp As Boolean = False
    Private m1Exp As Boolean = False
    Public Event Scaduto()
    Public Event Attiva()


    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ControllaAttivazione()
    End Sub

    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        ' Disabled first so that each enabling runs activation only once.
        Me.Timer2.Enabled = False
        Dim lAttiva As New cAttivazione
        If Not mLang Is Nothing Then lAttiva.UpdateLanguage(mLang)
        lAttiva.SoftwareKey = mSoftwareKey
        ' Checks stop only when activation reports success. Otherwise Timer1 keeps running.
        If lAttiva.AttivaProdotto(True, False) Then MyStop()
    End Sub
    Public Sub UpdateLanguage(ByVal Lang As ClassiBase.cLanguage) Implements ClassiBase.ILanguage.UpdateLanguage
        mLang = Lang
    End Sub
End Class
