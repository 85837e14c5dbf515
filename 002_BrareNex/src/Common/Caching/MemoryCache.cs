/*
 * Holds each cached request as compressed bytes in a dictionary keyed by KeyForCache; every Get
 * unpacks a new object from those bytes.
 */
using System.Collections.Generic;
using BrareNex.Common.Transport;

namespace BrareNex.Common.Caching
{
    internal class MemoryCache : CacheProviderBase
    {
        private Dictionary<string, byte[]> Cache = new Dictionary<string, byte[]>();
        public override TargetEnum CacheTo => TargetEnum.Memory;

        public override void Clear()
        {
            Cache.Clear();
            // Base Clear then removes each key from Keys by calling Remove.
            base.Clear();
        }

        protected override bool Remove(string Key)
        {
            Cache.Remove(Key);
            return Keys.Remove(Key);
        }

        protected override LookupRequest Get(string Key)
        {
            if (!Cache.ContainsKey(Key)) return null;

            return Compressor.Extract<LookupRequest>(Cache[Key]);
        }

        protected override void AddToCache(LookupRequest Req)
        {
            // Dictionary.Add throws on a duplicate key, which is why base Add removes any existing
            // entry first.
            Cache.Add(Req.KeyForCache, Compressor.Compress(Req, 9));
        }
    }
}
