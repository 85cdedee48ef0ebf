// Stand-in for the commercial Xceed control libraries, built on Windows Forms: the code imports
// these namespaces but uses no type of them, so each holds only a marker.
namespace Xceed.Editors
{
    internal static class NamespaceMarker { }
}

namespace Xceed.Utils.Collections
{
    internal static class NamespaceMarker { }
}
