// Stand-in for the SharePoint server object model (Microsoft.SharePoint.dll). SharePoint cannot run
// here, so this assembly holds only the types and members that the project's parts call, and reads
// the farm from a description XML file: the path in the environment variable SHAREPOINT_FARM_FILE,
// else farm.xml beside this assembly. Element names are objects, attributes are their properties
// read by member name; a missing attribute reads as empty, zero or null.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Xml.Linq;

namespace Microsoft.SharePoint
{
    /// <summary>The loaded farm description, shared by every object of the stand-in.</summary>
    internal static class FarmFile
    {
        static XDocument _doc;
        static string _loaded;
        internal static string Path
        {
            get
            {
                var p = Environment.GetEnvironmentVariable("SHAREPOINT_FARM_FILE");
                return string.IsNullOrEmpty(p) ? System.IO.Path.Combine(System.IO.Path.GetDirectoryName(typeof(FarmFile).Assembly.Location), "farm.xml") : p;
            }
        }
        /// <summary>The farm's root element, loaded once per farm file path.</summary>
        internal static XElement Root
        {
            get
            {
                lock (typeof(FarmFile))
                {
                    if (_doc == null || _loaded != Path) { _loaded = Path; _doc = XDocument.Load(_loaded); }
                    return _doc.Root;
                }
            }
        }
        internal static void Save() { lock (typeof(FarmFile)) { _doc?.Save(_loaded); } }
        /// <summary>Folder that holds uploaded file contents: the farm's FileStore attribute, relative to the farm file.</summary>
        internal static string FileStore => System.IO.Path.Combine(System.IO.Path.GetDirectoryName(System.IO.Path.GetFullPath(Path)), (string)Root.Attribute("FileStore") ?? "files");
        internal static string CurrentUser => (string)Root.Attribute("CurrentUser") ?? Environment.UserDomainName + "\\" + Environment.UserName;

        internal static string Norm(string url) => Uri.UnescapeDataString(url ?? "").Trim().TrimEnd('/').ToLowerInvariant();
        /// <summary>True when url is base or lies below it (whole path segments).</summary>
        internal static bool Under(string url, string baseUrl)
        {
            string u = Norm(url), b = Norm(baseUrl);
            return b.Length > 0 && (u == b || u.StartsWith(b + "/") || u.StartsWith(b + "?"));
        }
        /// <summary>The element of the given name whose Url holds url most closely.</summary>
        internal static XElement Closest(XElement scope, string name, string url) =>
            scope.DescendantsAndSelf(name).Where(e => Under(url, (string)e.Attribute("Url"))).OrderByDescending(e => ((string)e.Attribute("Url")).Length).FirstOrDefault();
    }

    /// <summary>Base of every farm object: wraps one element of the farm file.</summary>
    public abstract class FarmObject
    {
        internal XElement X;
        static readonly Type[] Types = typeof(FarmObject).Assembly.GetTypes();

        internal static T Wrap<T>(XElement e) where T : FarmObject
        {
            if (e == null) return null;
            var named = Types.FirstOrDefault(t => t.Name == "SP" + e.Name.LocalName && typeof(T).IsAssignableFrom(t));
            if (named == typeof(SPList) && (string)e.Attribute("BaseType") == "DocumentLibrary") named = typeof(SPDocumentLibrary);
            var o = (T)Activator.CreateInstance(named ?? typeof(T), true);
            o.X = e;
            return o;
        }
        internal C Many<C>(IEnumerable<XElement> xs) where C : IFarmCollection, new()
        {
            var c = new C();
            c.Fill(X, xs);
            return c;
        }

        internal static object Convert(string s, Type t)
        {
            if (s == null) return t.IsValueType ? Activator.CreateInstance(t) : (t == typeof(string) ? "" : null);
            if (t.IsEnum) return Enum.Parse(t, s.Replace('|', ','), true);
            if (t == typeof(Guid)) return new Guid(s);
            if (t == typeof(TimeSpan)) return TimeSpan.Parse(s, CultureInfo.InvariantCulture);
            if (t == typeof(DateTime)) return DateTime.Parse(s, CultureInfo.InvariantCulture, DateTimeStyles.RoundtripKind);
            return System.Convert.ChangeType(s, t, CultureInfo.InvariantCulture);
        }
        internal string A(string name) => (string)X?.Attribute(name);
        /// <summary>The attribute named like the calling member, converted to T.</summary>
        protected T Get<T>([CallerMemberName] string name = "") => (T)Convert(A(name), typeof(T));
        protected string S([CallerMemberName] string name = "") => A(name) ?? "";
        protected void Set(object value, [CallerMemberName] string name = "") => X.SetAttributeValue(name, value is DateTime d ? d.ToString("o") : value);
        internal T Up<T>(string name) where T : FarmObject => Wrap<T>(X.AncestorsAndSelf(name).FirstOrDefault());
        internal T Kid<T>(string name) where T : FarmObject => Wrap<T>(X.Element(name));
        /// <summary>The nearest such child up the tree, else an empty one whose members read empty.</summary>
        internal T Inherited<T>(string name) where T : FarmObject => Wrap<T>(X.AncestorsAndSelf().Select(a => a.Element(name)).FirstOrDefault(k => k != null) ?? new XElement(name));
        internal XElement SiteX => X.AncestorsAndSelf("Site").FirstOrDefault();
        internal XElement WebX => X.AncestorsAndSelf("Web").FirstOrDefault();
        /// <summary>The site user that the attribute names by login name, name or ID.</summary>
        internal SPUser UserRef(string attr) => Ref<SPUser>(SiteX ?? FarmFile.Root, "User", A(attr));
        /// <summary>An object that an attribute names: the element of that kind whose Name, LoginName or ID matches.</summary>
        internal T Ref<T>(XElement scope, string kind, string key) where T : FarmObject =>
            key == null || scope == null ? null : Wrap<T>(scope.Descendants(kind).FirstOrDefault(e => Matches(e, key)));
        internal static bool Matches(XElement e, string key) =>
            new[] { "LoginName", "Name", "Title", "ID", "Id", "InternalName" }.Any(a => string.Equals((string)e.Attribute(a), key, StringComparison.OrdinalIgnoreCase));
        /// <summary>All attributes of the element, as the property bag that SharePoint keeps on files and folders.</summary>
        public Hashtable Properties => new Hashtable(X.Attributes().ToDictionary(a => a.Name.LocalName, a => (object)a.Value), StringComparer.OrdinalIgnoreCase);
        public override string ToString() => A("Name") ?? A("Title") ?? A("Url") ?? base.ToString();
    }

    internal interface IFarmCollection { void Fill(XElement owner, IEnumerable<XElement> xs); }

    /// <summary>Base of the collections: enumerable, counted and indexed by position, name or ID.</summary>
    public class FarmCollection<T> : IEnumerable<T>, IFarmCollection where T : FarmObject
    {
        internal List<T> L = new List<T>();
        internal XElement Owner;
        void IFarmCollection.Fill(XElement owner, IEnumerable<XElement> xs) { Owner = owner; L = xs.Select(FarmObject.Wrap<T>).ToList(); }
        public int Count => L.Count;
        public T this[int index] => L[index];
        public T this[string name] => L.FirstOrDefault(o => FarmObject.Matches(o.X, name)) ?? throw new ArgumentException("Value does not fall within the expected range.", name);
        public T this[Guid id] => L.FirstOrDefault(o => new[] { "ID", "Id", "UniqueId" }.Any(a => Guid.TryParse(o.A(a), out var g) && g == id)) ?? throw new ArgumentException("Value does not fall within the expected range.", id.ToString());
        public T GetByID(int id) => L.FirstOrDefault(o => o.A("ID") == id.ToString(CultureInfo.InvariantCulture)) ?? throw new ArgumentException("User cannot be found.", id.ToString());
        public IEnumerator<T> GetEnumerator() => L.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => L.GetEnumerator();
    }
}
