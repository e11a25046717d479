Imports Peldedor.Galvalia.NetTrace


#Region "Componentwise Tags"
''' <summary>
''' Members take implicit values from zero in declaration order, so inserting one renumbers every
''' later member.
''' </summary>
<TraceTags(), EnumDesc("Tags in UnknownDriverLib")> _
Friend Enum t
    <TagDesc("D9111 Driver")> _
    D9111Driver

    <TagDesc("D9111 Task")> _
    D9111Task

    <TagDesc("D9111 AnalogDigitalIn")> _
    D9111AnaDigIn

    <TagDesc("D9111 DigitalOutput")> _
    D9111DigOut
End Enum
#End Region
