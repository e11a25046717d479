// A stand-in for CrystalDecisions.Shared of the Crystal Reports runtime.
namespace CrystalDecisions.Shared
{
    public enum ExportFormatType
    {
        RichText = 2,
        WordForWindows = 3,
        Excel = 4,
        PortableDocFormat = 5
    }

    public class ExportOptions
    {
        public ExportFormatType ExportFormatType { get; set; }
    }

    public class RequestContext
    {
    }
}
