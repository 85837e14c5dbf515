/*
 * Serializes any object to JSON with Newtonsoft.Json, either indented or compact, and drops or
 * keeps null-valued members according to IgnoreNulls.
 */
using Newtonsoft.Json;
// ReSharper disable once CheckNamespace

namespace BrareNex.DataServices.Extensions
{
	public static class OtherExt
	{
        public static string ToJson(this object Source, bool Indented = false, bool IgnoreNulls = false)
        {
            return JsonConvert.SerializeObject(Source, Indented ? Formatting.Indented : Formatting.None, 
                new JsonSerializerSettings {NullValueHandling = IgnoreNulls ? NullValueHandling.Ignore : NullValueHandling.Include});
        }
    }
}
