/*
 * A plain list of IDocument that also serves as an IDocumentCollection, with no members of its
 * own.
 */
using System.Collections.Generic;

namespace Obtaza.PrideLia.Franchise
{
    public class DocumentCollection : List<IDocument>, IDocumentCollection
    {
    }
}
