' Buffers datalogger blocks downloaded for a var and keeps the var's download settings. DLBlocks
' is a locked FIFO of DLBlock: producers call Enqueue, and consumers loop on Read and then
' Dequeue, as Testclass shows. DLMultiBlocks keys vars, driver interfaces and blocks by an ID of
' type T, and saves single blocks to files or loads them back. Datalogger keeps its read position
' (the last EEPROM index and the last start time) in the settings of the var's ancestor, under
' keys derived from the var's full address. It loads them when enabled and writes them back only
' when they change.
Imports System.Math
Imports Peldedor.Calcara.Threading.ResourceLocks
Imports Peldedor.Adranon.Collections.Generic
Imports Peldedor.Adranon.Serialize
Imports StruttureDati.Datalogger

Namespace Nodes.Vars.Datalogger
    ''' <summary>
    ''' Builds five blocks of five entries and then drains them. The date accumulates minutes, so
    ''' block i starts 1+2+…+i minutes after now; for example, block 3 starts at +6 minutes and its
    ''' entries at +1 to +5 seconds from that.
    ''' </summary>
    Friend Class Testclass
        Public Shared Sub Test()
            Dim data As DateTime = DateTime.Now
            Dim blocks As New DLBlocks

            Dim block As DLBlock
            For i As Integer = 1 To 5
                data = data.AddMinutes(i)
                block = New DLBlock(data, i)
                For j As Integer = 1 To 5
                    block.Enqueue(New DLEntry(data.AddSeconds(j), j))
                Next
                blocks.Enqueue(block)
            Next

            Do While blocks.Read
                block = blocks.Dequeue
                Do While block.Read
                    Dim entry As DLEntry = block.Dequeue
                Loop
            Loop
        End Sub
    End Class

	Public Class DLBlocks
		Private _oLock As New OneManyResourceLock()
		''' <summary>
		''' Guarded by _oLock: Enqueue and Dequeue take the write side, and Read takes the read
		''' side.
		''' </summary>
		Dim _queue As New Queue(Of DLBlock)

		Friend Sub Enqueue(ByVal block As DLBlock)
			' Null blocks are dropped, so the queue never holds Nothing.
			If (block Is Nothing) Then Exit Sub
			Using _oLock.WaitToWrite
				_queue.Enqueue(block)
			End Using
		End Sub

		''' <summary>
		''' Call Read first: an empty queue throws a CALRAVELException with the
		''' CALRAVEL_VAR_DATALOGGERNOTSUPPORTED code.
		''' </summary>
		Public Function Dequeue() As DLBlock
			' The Count check and the removal happen under one write hold, so two consumers cannot
			' both take the last block. A Read that returned True can still be followed by a throw
			' here if another consumer dequeues in between.
			Using _oLock.WaitToWrite
				If (_queue.Count > 0) Then
					Return _queue.Dequeue
				Else
					Throw New Exceptions.CALRAVELException(Exceptions.CALRAVEL_ERR.CALRAVEL_VAR_DATALOGGERNOTSUPPORTED, "Datalogger is empty.")
				End If
			End Using
		End Function

		Public Function Read() As Boolean
			Using _oLock.WaitToRead
				Return _queue.Count > 0
			End Using
		End Function
	End Class

    ''' <summary>
    ''' Three keyed lists share the ID type T. AddEntry needs a block already stored under its ID,
    ''' which subclasses are expected to supply through BuildBlocks.
    ''' </summary>
    Public MustInherit Class DLMultiBlocks(Of T)
        Protected _kpVar As New KeyedList(Of T, Var)
        Protected _kpVarITD As New KeyedList(Of T, Internal.iVarToDriver)
        Protected _kpBl As New KeyedList(Of T, StruttureDati.Datalogger.DLBlock)
        ''' <summary>
        ''' Becomes True on the first AddEntry; nothing here sets it back.
        ''' </summary>
        Private _dataWasEnqueued As Boolean

        Public MustOverride Sub BuildBlocks(ByVal startDateTime As DateTime, ByVal interval As Double)
        Public MustOverride Sub SaveBlocks()

        Public Function Var(ByVal ID As T) As Var
            Return _kpVar.Item(ID)
        End Function
        Public Function VarITD(ByVal ID As T) As Internal.iVarToDriver
            Return _kpVarITD.Item(ID)
        End Function
        Public Function Block(ByVal ID As T) As StruttureDati.Datalogger.DLBlock
            Return _kpBl.Item(ID)
        End Function

        Public Sub AddEntry(ByVal ID As T, ByVal time As DateTime, ByVal value As Object)
            _kpBl.Item(ID).Enqueue(New StruttureDati.Datalogger.DLEntry(time, value))
            _dataWasEnqueued = True
        End Sub
        Public ReadOnly Property DataWasEnqueued() As Boolean
            Get
                Return _dataWasEnqueued
            End Get
        End Property

#Region "serialize"
        ''' <summary>
        ''' Any existing block for ID is removed before the file is read, so if deserialization
        ''' throws, ID is left with no block.
        ''' </summary>
        Public Sub ReadFromFile(ByVal ID As T, ByVal filename As String)
            If _kpBl.ContainsKey(ID) Then
                _kpBl.Remove(ID)
            End If
            Dim blk As DLBlock = Nothing
                BinSerializerEx.ObjectReadFromFile(blk, filename)
                _kpBl.Add(ID, blk)
        End Sub
        Public Sub SaveToFile(ByVal ID As T, ByVal filename As String)
            Dim blk As DLBlock = _kpBl.Item(ID)
            BinSerializerEx.ObjectSaveToFile(blk, filename)
        End Sub
#End Region

        Public Sub New(ByVal vars As Vars)
        End Sub
    End Class

	Public Class Datalogger
        Private _parent As Var
        Private _downloadInterval As Double
        Private _SamplesToDownloadByNetRequest As Integer
        Private _eepromMemoryThresholdToResetDevice As Integer
        Private _syncDeviceWithPCAfterDownload As Boolean
        Private _enabled As Boolean
        ''' <summary>
        ''' Var's EnqueueDataLoggerBlock pushes downloaded blocks into this queue.
        ''' </summary>
        Private _blocks As New DLBlocks

        ''' <summary>
        ''' Read position persisted in settings; each value has its own key, built in New.
        ''' </summary>
        Private _lastEEPROMReaded As Integer
        Private _lastEEPROMReadedxPath As String
        Private _lastStartDateTimeReaded As DateTime
        Private _lastStartDateTimeReadedxPath As String

        Friend Property lastStartDateTimeReaded() As DateTime
            Get
                Return _lastStartDateTimeReaded
            End Get
            Set(ByVal value As DateTime)
                ' Writes to settings only on a real change, so assigning the same time again does
                ' not touch the store. The store is reached through four Parent hops from the
                ' owning var.
                If DateTime.Compare(_lastStartDateTimeReaded, value) <> 0 Then
                    _lastStartDateTimeReaded = value
                    _parent.Parent.Parent.Parent.Settings.PutSetting(_lastStartDateTimeReadedxPath, _lastStartDateTimeReaded)

                End If
            End Set
        End Property
        Friend Property lastEEPROMREADED() As Integer
            Get
                Return _lastEEPROMReaded
            End Get
            Set(ByVal value As Integer)
                ' Same change-only write as lastStartDateTimeReaded, under the EEPROM key.
                If (_lastEEPROMReaded <> value) Then
                    _lastEEPROMReaded = value
                    _parent.Parent.Parent.Parent.Settings.PutSetting(_lastEEPROMReadedxPath, _lastEEPROMReaded)
                End If
            End Set
        End Property
        ''' <summary>
        ''' While the datalogger is enabled, Var polls at this value, in seconds, instead of at its
        ''' own Interval.
        ''' </summary>
        Public Property DownloadInterval() As Double
            Get
                Return _downloadInterval
            End Get
            Set(ByVal value As Double)
                ' A change is pushed to the owning var, which re-sets its polling timer interval
                ' and raises a VC_INTERVAL change; an equal value does nothing.
                If _downloadInterval <> value Then
                    _downloadInterval = value
                    _parent.DataloggerDownloadInterval = value
                End If
            End Set
        End Property

        Public Property SamplesToDownloadByNetRequest() As Integer
            Get
                Return _SamplesToDownloadByNetRequest
            End Get
            Set(ByVal value As Integer)
                _SamplesToDownloadByNetRequest = value
            End Set
        End Property
        Public Property EepromMemoryThresholdToResetDevice() As Integer
            Get
                Return _eepromMemoryThresholdToResetDevice
            End Get
            Set(ByVal value As Integer)
                _eepromMemoryThresholdToResetDevice = value
            End Set
        End Property
        Public Property SyncDeviceWithPCAfterDownload() As Boolean
            Get
                Return _syncDeviceWithPCAfterDownload
            End Get
            Set(ByVal value As Boolean)
                _syncDeviceWithPCAfterDownload = value
            End Set
        End Property

        Public Property Enabled() As Boolean
            Get
                Return _enabled
            End Get
            Set(ByVal value As Boolean)
                _enabled = value
                ' Enabling reloads the read position from settings, with defaults of 0 and 1
                ' January 2000. The values go straight into the fields, bypassing the setters, so
                ' nothing is written back. Disabling keeps the last loaded values.
                If (value) Then
                    Dim sett As Peldedor.Galvalia.Config.iSettings = _parent.Parent.Parent.Parent.Settings
                    sett.GetSetting(_lastEEPROMReadedxPath, 0, _lastEEPROMReaded)
                    sett.GetSetting(_lastStartDateTimeReadedxPath, CDate("01/01/2000"), _lastStartDateTimeReaded)
                End If
            End Set
        End Property
        Public ReadOnly Property Blocks() As DLBlocks
            Get
                Return _blocks
            End Get
        End Property

        ''' <summary>
        ''' Keys derive from the var's full address, so each var keeps its own read position, and
        ''' vars with the same full address would share one.
        ''' </summary>
        Friend Sub New(ByVal TheParent As Var)
            Me._parent = TheParent
            Dim xPath As String = _parent.Address.FullAddress

            _lastEEPROMReadedxPath = xPath & "/LastEEpromReaded"
            _lastStartDateTimeReadedxPath = xPath & "/LastDateTimeReaded"
        End Sub
    End Class
End Namespace
