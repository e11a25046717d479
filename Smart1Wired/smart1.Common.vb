' Declares this library's trace tags, each with a description attribute.
Imports Peldedor.Galvalia.NetTrace

<EnumDescAttribute("Tags in Smart1 Wired Driver Lib")> <TraceTagsAttribute()> Enum t
    <TagDescAttribute("SM1W Driver")> SM1WDriverEx
    <TagDescAttribute("SM1W Task")> SM1WTaskEx
    <TagDescAttribute("SM1W Read Datalogger")> SM1WReadDatalogger
End Enum
