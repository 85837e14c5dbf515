/*
 * Base store for cached lookup requests, keeping an in-memory key list of request clones. Its
 * virtual hooks RefreshKeys, Remove(string), Get(string) and AddToCache do nothing here, so this
 * class alone caches nothing and its Get returns null. Add builds the clone, removes any entry
 * with the same key, then records the clone and calls AddToCache. Subclasses override the hooks to
 * hold the actual data.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using BrareNex.Common.Caching;
using BrareNex.Common.Collections;
using BrareNex.Common.Extensions;
using BrareNex.Common.Transport;

namespace BrareNex.Common.Caching
{
    public class CacheProviderBase
    {
        public virtual TargetEnum CacheTo => TargetEnum.None;

        protected KeyedCollection<string, LookupRequest> Keys { get; set; } =
            new KeyedCollection<string, LookupRequest>();

        public virtual KeyedCollection<string, LookupRequest> ListKeys()
        {
            RefreshKeys();
            return Compressor.Copy(Keys);
        }

        public virtual void RefreshKeys()
        {
        }

        public virtual void Clear()
        {
            // Runs backwards because an overriding Remove deletes from Keys during the loop.
            for (var I = Keys.Count - 1; I >= 0; I--) Remove(Keys[I].KeyForCache);
        }

        protected virtual bool Remove(string Key)
        {
            return false;
        }

        public bool Remove(LookupRequest Req)
        {
            return Remove(Req.KeyForCache);
        }

        public int Remove(int TableNo)
        {
            // Keys are gathered first so the removals do not disturb the query; only removals that
            // report true are counted.
            var Items = new List<string>(ListKeys().Where(item => item.TableNo == TableNo).Select(item => item.KeyForCache));
            var I = 0;
            for (var J = 0; J < Items.Count; J++)
                if (Remove(Items[J]))
                {
                    I++;
                }
            
            return I;
        }

        /// <summary>
        /// Reads the in-memory key list without calling RefreshKeys.
        /// </summary>
        internal LookupRequest GetKey(string key)
        {
            return Keys.Get(key, false);
        }

        protected virtual LookupRequest Get(string Key)
        {
            return null;
        }

        public LookupRequest Get(LookupRequest Req)
        {
            return Get(Req.KeyForCache);
        }

        protected virtual void AddToCache(LookupRequest Req)
        {
        }

        public void Add(LookupRequest Req, DataTable Tbl)
        {
            var Clone = Compressor.Copy(Req);
            Clone.IsCached = true;
            Clone.dtmRefreshed = DateTime.Now;
            Clone.LookupData = Tbl.Copy();

            // Removing first lets a subclass drop both the old key and its stored copy before the
            // new clone goes in.
            if (Keys.Contains(Req.KeyForCache)) Remove(Req.KeyForCache);

            Keys.Add(Clone);
            AddToCache(Clone);
        }
    }
}
