// Stand-in for the SharePoint server object model, namespaces Microsoft.SharePoint.Utilities
// (encoding helpers) and Microsoft.SharePoint.WebPartPages (the web parts of a page: WebPart
// elements inside the page's File element in the farm description file). Only what the parts call.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Web;
using System.Xml.Linq;

namespace Microsoft.SharePoint.Utilities
{
    public static class SPEncode
    {
        public static string HtmlEncode(string keywordString) => HttpUtility.HtmlEncode(keywordString);
        public static string UrlDecodeAsUrl(string urlString) => HttpUtility.UrlDecode(urlString);
    }
}

namespace Microsoft.SharePoint.WebPartPages
{
    public class WebPart : System.Web.UI.WebControls.WebParts.WebPart
    {
        public Guid StorageKey { get; internal set; }
    }

    public class SPLimitedWebPartCollection : IEnumerable<WebPart>
    {
        internal List<WebPart> L = new List<WebPart>();
        public int Count => L.Count;
        public IEnumerator<WebPart> GetEnumerator() => L.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    public class SPLimitedWebPartManager : IDisposable
    {
        readonly XElement _page;
        internal SPLimitedWebPartManager(XElement page, SPWeb web) { _page = page; Web = web; }
        public SPWeb Web { get; }
        public SPLimitedWebPartCollection WebParts
        {
            get
            {
                var c = new SPLimitedWebPartCollection();
                foreach (var e in _page?.Elements("WebPart") ?? Enumerable.Empty<XElement>())
                    c.L.Add(new WebPart { Title = (string)e.Attribute("Title") ?? "", StorageKey = Guid.TryParse((string)e.Attribute("StorageKey"), out var g) ? g : Guid.Empty });
                return c;
            }
        }
        public void Dispose() { }
    }
}
