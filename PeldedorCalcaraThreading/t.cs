using Peldedor.Galvalia.NetTrace;

/// <summary>
/// Trace tags for this assembly.
/// </summary>
[TraceTags()]
[EnumDesc("Tags in Peldedor Calcara Threading")]
internal enum t
{
	[TagDesc("Task Processing Queue")]
	TaskProcessingQueue,
	[TagDesc("Task Command")]
	TaskCommand,
	[TagDesc("Continuus Thread")]
	ContinuusThread
}
