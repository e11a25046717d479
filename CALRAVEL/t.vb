' Declares the trace tag categories of the runtime, each with a description attribute. Being
' Friend, the tags can be used only inside this assembly.
Imports Peldedor.Calcara.Threading.ResourceLocks
Imports Peldedor.Galvalia.NetTrace

<TraceTagsAttribute()> _
<EnumDesc("Tags in CALRAVEL")> _
Friend Enum t
    <TagDescAttribute("Core Node Runtime Creation")> _
    CoreNodeRuntimeCreation
    <TagDescAttribute("Core Node Main Thread")> _
    CoreMainThread
    <TagDescAttribute("Core Node Connection status")> _
    CoreConnectionStatus
    <TagDescAttribute("Core Node Task")> _
    CoreTask
    <TagDescAttribute("Core Node Var")> _
    CoreVar

End Enum
