' Trace categories for the module, driver and task, each marked with error, info, verbose and
' warning levels. The driver logs under D9111Driver and the node under D9111Task.
Imports System
Imports CALRAVEL.Exceptions
Imports Peldedor.Galvalia.NetTrace

Namespace D9111Nodes

    Public Enum t
        <Type(TraceLevel.Error, TraceLevel.Info, TraceLevel.Verbose, TraceLevel.Warning)> D9111Module
        <Type(TraceLevel.Error, TraceLevel.Info, TraceLevel.Verbose, TraceLevel.Warning)> D9111Driver
        <Type(TraceLevel.Error, TraceLevel.Info, TraceLevel.Verbose, TraceLevel.Warning)> D9111Task
    End Enum

End Namespace
