' Tags for tracing in this library, one per area: driver, task, analog channels, totalizers with
' counters, and digital inputs and outputs, each described by an attribute.
Imports Peldedor.Galvalia.NetTrace

<TraceTagsAttribute(), EnumDescAttribute("Tags in UnknownDriverLib")> _
Friend Enum t
    <TagDescAttribute("VR18 Driver")> VR18Driver = 0
    <TagDescAttribute("VR18 Task")> VR18Task = 1
    <TagDescAttribute("VR18 Analog36In")> Vr18Analog36In = 2
    <TagDescAttribute("VR18 TotalizerAndCounter")> Vr18TotAndCount = 3
    <TagDescAttribute("VR18 Digital36InOut")> Vr18Digital36InOut = 4
End Enum
