/*
 * Contract for objects that carry a DataSet of lookup tables; Cache.GetLookups reads this DataSet
 * to answer requests without calling the server.
 */
using System.Data;
using BrareNex.Common.Caching;
using BrareNex.Common.Data;
using BrareNex.Common.Extensions;
using BrareNex.Common.Helpers;
using BrareNex.Common.Localization;
using BrareNex.Common.Transport;
using BrareNex.Libraries;

namespace BrareNex.Libraries.TransportObjects
{
    public interface ITransportableObject
    {
        DataSet LookupData { get; set; }
    }
}
