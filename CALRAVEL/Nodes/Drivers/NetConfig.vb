' Groups the serializable settings of a network driver: the assembly file, the port type with its
' address and settings string, idle timing, network monitoring with its polling interval, and a
' simulation flag. Dim inside a Structure declares public fields.
Imports System.Drawing.Design

Namespace Nodes.Drivers

    <Serializable()> Public Structure NetConfig

        Dim Assembly As NetConfigAssembly

        <Serializable()> Public Structure NetConfigAssembly
            Dim FilePath As String
            Dim FileName As String
        End Structure

        Dim Port As NetConfigPort

        <Serializable()> Public Structure NetConfigPort
            Dim Type As PORT_TYPE
            Dim Address As String
            Dim Settings As String
            Dim KeepPortOpenedWhenSocketError As Boolean
        End Structure

        Dim Idle As NetConfigIdle

        <Serializable()> Public Structure NetConfigIdle
            Dim IdleSecs As Long
            Dim IdleAfterErrorSecs As Long
            Dim Allowed As Boolean
        End Structure

        Dim Monitor As NetConfigMonitor

        <Serializable()> Public Structure NetConfigMonitor
            Dim MonitorNet As Boolean
            ''' <summary>
            ''' This is a Double, unlike the Long idle fields, so the polling interval can be a
            ''' fraction of a second.
            ''' </summary>
            Dim PollingNetSecs As Double
        End Structure

        Dim Simulating As Boolean
    End Structure


End Namespace
