// Namespaces that files of this project import and that hold none of the types they use here.
namespace AlneDex.filters { }
namespace AlneDex.CrossOrigin { }
namespace AlneDex.Common { }
namespace AlneDex.Auth { }
namespace AlneDex.Validation.SLT { }
namespace AlneDex.Models.APIResponseEntities { }
namespace AlneDex.Models.RestrictionAttributes { }
namespace AlneDex.Models.Exceptions { }
namespace AlneDex.Models.Columns { }
namespace IxviLor.Client.IxviLorToolkit.Extensions { }
namespace IxviLor.Client.IxviLorToolkit.ToolkitExtensions { }
namespace IxviLor.Client.MISTransactionLogComponent { }
namespace DordeDex.Entity { }
// ProcessMappings imports the members of this class (using static) and uses none of them.
namespace DordeDex { static class SqliteData { } }
