// Some files import these namespaces although they use nothing from them; a namespace exists
// only while it holds a type, so each holds an empty internal one.

namespace Obtaza.SageL50v28.Consts
{
    internal static class NamespaceMarker { }
}

namespace Obtaza.SageL50v28.Data.PurchaseLedger
{
    internal static class NamespaceMarker { }
}
