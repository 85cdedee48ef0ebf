// Some files import these namespaces although they use nothing from them; a namespace exists
// only while it holds a type, so each holds an empty internal one.

namespace Obtaza.CodeBase.Utilities
{
	internal static class NamespaceMarker { }
}

namespace Obtaza.CodeBase.Logging
{
	internal static class NamespaceMarker { }
}

namespace Obtaza.CodeBase.ExtensionMethods
{
	internal static class NamespaceMarker { }
}

namespace Obtaza.CodeBase.Extensions
{
	internal static class NamespaceMarker { }
}
