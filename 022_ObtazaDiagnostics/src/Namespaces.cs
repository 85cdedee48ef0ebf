// Some files import this namespace although they use nothing from it; a namespace exists only
// while it holds a type, so it holds an empty internal one.

namespace Obtaza.Diagnostics.Logging
{
	internal static class NamespaceMarker { }
}
