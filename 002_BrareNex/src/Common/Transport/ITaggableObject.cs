/*
 * Contract for objects that list their tag values as DataFieldBase items.
 */
using System.Collections.Generic;
using BrareNex.Libraries;

namespace BrareNex.Common.Transport
{
    public interface ITaggableObject
    {
        List<DataFieldBase> GetTagsValues();
    }
}
