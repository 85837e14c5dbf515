/*
 * Contract for building URLs from an action and a controller, with route values given as a
 * dictionary or an object; also from content paths or a UrlLink.
 */
using System.Collections.Generic;
using System.Web;

namespace BrareNex.Common.Web
{
    public interface IUrlBuilder
    {
        string Action(string ActionName, string Controller, Dictionary<string, object> routeValues);
        string Action(string ActionName, string Controller, object routeValues = null);
        string Content(string ContentUrl);
        string FromLink(UrlLink Src);
    }
}
