// The namespaces renralin.core.Shared and renralin.core.Core, which files of this part import; they
// hold nothing else here.
namespace renralin.core.Shared
{
    internal static class NamespaceShared { }
}

namespace renralin.core.Core
{
    internal static class NamespaceCore { }
}
