/*
 * Builds URL strings on top of a base URL, either as controller/action paths with an encoded query
 * string or as content paths relative to the base. UrlLink stores one such target and renders
 * itself through an IUrlBuilder, by default a new UrlBuilder. The builder's FromLink decides
 * between the content form and the action form.
 */
using BrareNex.Common.Extensions;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Web;

namespace BrareNex.Common.Web
{
    [Serializable]
    public class UrlBuilder : IUrlBuilder
    {

        public virtual string BaseUrl { get; set; } = "";

        public UrlBuilder(string baseUrl)
        {
            this.BaseUrl = baseUrl;
        }

        public virtual string Action(string ActionName, string Controller, object routeValues = null)
        {
            // dictObj is typed as a Dictionary, so the call below binds to the dictionary overload
            // rather than back to this method, even when routeValues is null.
            Dictionary<string, object> dictObj = null;
            if (routeValues != null)
                dictObj = routeValues.ToDictionaryObj();
            return this.Action(ActionName, Controller, dictObj);
        }

        public string FromLink(UrlLink Src)
        {
            // A non-empty Url takes precedence and is treated as a content path. Otherwise
            // Controller, Action and RouteValues build an action URL.
            return Src.Url.IsEmpty()
                    ? this.Action(Src.Action, Src.Controller, Src.RouteValues)
                    : this.Content(Src.Url);
        }

        public virtual string Action(string ActionName, string Controller, Dictionary<string, object> routeValues)
        {
            // A slash is added only when the trimmed base lacks one, and the trimmed names follow.
            // Keys and values are URL-encoded in the dictionary's enumeration order, and a null
            // value leaves an empty entry. Example: base "/app", Controller "Home", Action "Index"
            // and {id=5, q=null} give "/app/Home/Index?id=5&q=".
            var sb = new StringBuilder(this.BaseUrl.Trim());
            if (!this.BaseUrl.Trim().EndsWith("/"))
                sb.Append("/");
            sb.Append(Controller.Trim() + "/" + ActionName.Trim());
            if (routeValues != null && routeValues.Count > 0)
            {
                sb.Append("?");
                for (int i = 0; i <= routeValues.Count - 1; i++)
                {
                    if (i > 0)
                        sb.Append("&");
                    sb.Append(HttpUtility.UrlEncode(routeValues.Keys.ElementAt(i)) + "=");
                    var oVal = routeValues[routeValues.Keys.ElementAt(i)];
                    if (oVal != null)
                        sb.Append(HttpUtility.UrlEncode(oVal.ToString().Trim()));
                }
            }
            return sb.ToString();
        }

        public virtual string Content(string ContentUrl)
        {
            var sb = new StringBuilder(BaseUrl.Trim().EndsWithAdd("/"));
            ContentUrl = ContentUrl.Trim();
            // A leading "~/" drops two characters, and a leading "~" or "/" drops one. So
            // "~/css/a.css", "/css/a.css" and "css/a.css" all append "css/a.css" after the base.
            if (ContentUrl.StartsWith("~/"))
                sb.Append(ContentUrl.Substring(2));
            else if (ContentUrl.StartsWith("~") || ContentUrl.StartsWith("/"))
                sb.Append(ContentUrl.Substring(1));
            else
                sb.Append(ContentUrl);
            return sb.ToString();
        }
    }

    public class UrlLink
    {
        public string Controller { get; set; } = "";
        public string Action { get; set; } = "";
        public string Url { get; set; } = "";
        public Dictionary<string, object> RouteValues { get; set; } = new Dictionary<string, object>();

        public UrlLink()
        {
        }
        public UrlLink(string Action, string Controller = "", object routeValues = null)
        {
            this.Action = Action;
            this.Controller = Controller;
            if (routeValues != null)
            {
                // ToDictionaryObj turns the route object into a dictionary. Without one,
                // RouteValues keeps the empty dictionary from its initializer.
                this.RouteValues = routeValues.ToDictionaryObj();
            }
        }

        public override string ToString()
        {//Default uses an empty base url
            return this.ToString("");
        }

        public string ToString(string BaseUrl)
        {//Specifies a base url to use when building final url
            // A new UrlBuilder is made on each call. To reuse a builder, or to change how links
            // render, pass an IUrlBuilder to the next overload.
            return this.ToString(new UrlBuilder(BaseUrl));
        }

        public string ToString(IUrlBuilder Url)
        {//Builder to use
            return Url.FromLink(this);
        }
    }
}
