// Namespaces that the using lines of this part name but from which it takes no type; an
// assembly's metadata keeps no empty namespace, so they are declared here.
namespace CALRAVEL.VarUtils { }
namespace CALRAVEL.UserObjectsBase.Net { }
namespace CALRAVEL.Nodes.Drivers.Serial { }
namespace CALRAVEL.Nodes.Drivers.Net.TCP.Client { }
namespace CALRAVEL.Nodes.Loggers.WFileLogger { }
namespace CALRAVEL.Nodes.Loggers.TextFileLogger { }
namespace CALRAVEL.Stream.Log { }
namespace CALRAVEL.Nodes.Tasks.Protocols { }
namespace Peldedor.Galvalia.Variables { }
namespace Peldedor.Galvalia.Enums { }
namespace Peldedor.Calcara.DriversEx { }
namespace Peldedor.Calcara.Attributes { }
namespace Peldedor.Adranon.Logging { }
namespace Peldedor.Adranon.Converters { }
namespace Peldedor.Adranon.Common { }
