' Trace tag enumeration, where each TagDesc attribute gives one member its description text for
' tracing.
Imports Peldedor.Galvalia.NetTrace

<TraceTags(),EnumDesc("Tags in UnknownDriverLib")>  Friend Enum t
    <TagDesc("Power Meter Driver")> PowerMeterDriver
    <TagDesc("Power Meter Task")> PowerMeterTask
    <TagDesc("Power Meter VoltCurrPow")> PowerMeterVoltCurrPow

End Enum
