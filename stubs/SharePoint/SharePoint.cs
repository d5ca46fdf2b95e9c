// Stand-in for the SharePoint server object model, namespace Microsoft.SharePoint: sites, webs,
// lists, folders, files, items, users, groups, permissions, alerts, audit, change log and usage
// data, read from the farm description file (see Farm.cs). Only what the project's parts call.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Data;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Xml.Linq;
using Microsoft.SharePoint.Administration;
using Microsoft.SharePoint.Workflow;

namespace Microsoft.SharePoint
{
    public class SPSite : FarmObject, IDisposable
    {
        readonly string _url;
        internal SPSite() { }
        /// <summary>Opens the site collection that holds the URL; throws as SharePoint does when the farm has none.</summary>
        public SPSite(string requestUrl)
        {
            X = FarmFile.Closest(FarmFile.Root, "Site", requestUrl) ?? throw new FileNotFoundException("The Web application at " + requestUrl + " could not be found. Verify that you have typed the URL correctly.");
            _url = requestUrl;
        }
        public SPSite(Guid id)
        {
            X = FarmFile.Root.Descendants("Site").FirstOrDefault(e => SPChange.Id(e, "ID") == id) ?? throw new FileNotFoundException("The site with the id " + id + " could not be found.");
        }
        public Guid ID => Get<Guid>();
        public string Url => S();
        public SPWeb RootWeb => Kid<SPWeb>("Web");
        public SPWebCollection AllWebs => Many<SPWebCollection>(X.Descendants("Web"));
        public SPWeb OpenWeb() => Wrap<SPWeb>(FarmFile.Closest(X, "Web", _url ?? Url)) ?? RootWeb;
        public SPWeb OpenWeb(Guid id) => Wrap<SPWeb>(X.Descendants("Web").FirstOrDefault(e => SPChange.Id(e, "ID") == id)) ?? throw new FileNotFoundException("There is no web with the id " + id + ".");
        public SPWebApplication WebApplication => Up<SPWebApplication>("WebApplication");
        public SPAudit Audit => Wrap<SPAudit>(X);
        public SPFeatureCollection Features => Many<SPFeatureCollection>(X.Elements("Feature"));
        public SPList GetCatalog(SPListTemplateType typeCatalog) => RootWeb.GetCatalog(typeCatalog);
        /// <summary>
        /// The lcid argument is ignored in this stub, and every WebTemplate element at the farm
        /// root is returned; SharePoint returns only the templates for the given locale.
        /// </summary>
        public SPWebTemplateCollection GetWebTemplates(uint lcid) => Many<SPWebTemplateCollection>(FarmFile.Root.Elements("WebTemplate"));
        public DateTime LastContentModifiedDate => Get<DateTime>();
        public DateTime LastSecurityModifiedDate => Get<DateTime>();
        public SPUser Owner => UserRef("Owner");
        public SPUser SecondaryContact => UserRef("SecondaryContact");
        public SPQuota Quota => Inherited<SPQuota>("Quota");
        public bool ReadLocked => Get<bool>();
        public bool WriteLocked => Get<bool>();
        public UsageInfo Usage => new UsageInfo { Storage = Get<long>("Storage") };
        public SPWorkflowManager WorkflowManager => new SPWorkflowManager();
        /// <summary>
        /// Close and Dispose do nothing in this stub. SharePoint releases the unmanaged resources
        /// that the site object holds.
        /// </summary>
        public void Close() { }
        public void Dispose() { }
        /// <summary>
        /// This stub's UsageInfo carries only Storage, read from the site's Storage attribute.
        /// SharePoint's structure also reports bandwidth, hits, visits and discussion storage.
        /// </summary>
        public struct UsageInfo { public long Storage; }
    }

    public class SPWeb : FarmObject, IDisposable
    {
        public Guid ID => Get<Guid>();
        public string Title => S();
        public string Url => S();
        public string Name => ServerRelativeUrl.Substring(ServerRelativeUrl.LastIndexOf('/') + 1);
        public string Description => S();
        public string Theme => S();
        public string WebTemplate => S();
        public short Configuration => Get<short>();
        public DateTime Created => Get<DateTime>();
        public DateTime LastItemModifiedDate => Get<DateTime>();
        public string RequestAccessEmail => S();
        public bool RequestAccessEnabled => Get<bool>();
        public bool AllowAnonymousAccess => Get<bool>();
        public bool AllowUnsafeUpdates { get => Get<bool>(); set => Set(value); }
        public WebAnonymousState AnonymousState => Get<WebAnonymousState>();
        public System.Web.Configuration.AuthenticationMode AuthenticationMode => Get<System.Web.Configuration.AuthenticationMode>();
        public bool HasExternalSecurityProvider => Get<bool>();
        public bool QuickLaunchEnabled => Get<bool>();
        public bool SyndicationEnabled => Get<bool>();
        public bool TreeViewEnabled => Get<bool>();
        public bool IsRootWeb => X.Parent?.Name == "Site";
        public SPUser Author => UserRef("Author");
        public SPSite Site => Up<SPSite>("Site");
        public SPWeb ParentWeb => Wrap<SPWeb>(X.Parent?.Name == "Web" ? X.Parent : null);
        public SPWebCollection Webs => Many<SPWebCollection>(X.Elements("Web"));
        public SPWebCollection GetSubwebsForCurrentUser() => Many<SPWebCollection>(X.Elements("Web").Where(w => Wrap<SPWeb>(w).DoesUserHavePermissions(SPBasePermissions.ViewPages)));
        public SPListCollection Lists => Many<SPListCollection>(X.Elements("List"));
        public SPFieldCollection Fields => Many<SPFieldCollection>(X.Elements("Field"));
        /// <summary>
        /// This stub also includes the ContentType elements of every ancestor web. SharePoint's
        /// SPWeb.ContentTypes holds only the content types defined on that web, and leaves
        /// inherited ones to AvailableContentTypes.
        /// </summary>
        public SPContentTypeCollection ContentTypes => Many<SPContentTypeCollection>(X.AncestorsAndSelf("Web").SelectMany(w => w.Elements("ContentType")));
        public SPFeatureCollection Features => Many<SPFeatureCollection>(X.Elements("Feature"));
        public SPAlertCollection Alerts => Many<SPAlertCollection>(X.Elements("Alert"));
        public SPRecycleBinItemCollection RecycleBin => Many<SPRecycleBinItemCollection>(X.Elements("RecycleBinItem"));
        public SPRegionalSettings RegionalSettings => Inherited<SPRegionalSettings>("RegionalSettings");
        public SPListTemplateCollection ListTemplates => Many<SPListTemplateCollection>(FarmFile.Root.Elements("ListTemplate").Concat(SiteX.Elements("ListTemplate")));
        public SPWorkflowTemplateCollection WorkflowTemplates => Many<SPWorkflowTemplateCollection>(FarmFile.Root.Elements("WorkflowTemplate"));
        public SPAudit Audit => Wrap<SPAudit>(X);
        public SPUserCollection SiteUsers => Many<SPUserCollection>(SiteX.Elements("User"));
        public SPGroupCollection SiteGroups => Many<SPGroupCollection>(SiteX.Elements("Group"));
        /// <summary>Users and groups that this web's own role assignments name.</summary>
        public SPUserCollection Users => Many<SPUserCollection>(SiteX.Elements("User").Where(Named));
        public SPGroupCollection Groups => Many<SPGroupCollection>(SiteX.Elements("Group").Where(Named));
        bool Named(XElement p) => X.Elements("RoleAssignment").Any(r => Matches(p, (string)r.Attribute("Member")));
        public bool HasUniqueRoleAssignments => X.Elements("RoleAssignment").Any();
        public SPRoleAssignmentCollection RoleAssignments => Security.Assignments(this);
        public bool HasUniqueRoleDefinitions => X.Elements("RoleDefinition").Any();
        public SPRoleDefinitionCollection RoleDefinitions => Many<SPRoleDefinitionCollection>(Security.Definitions(X));
        public bool DoesUserHavePermissions(SPBasePermissions permissionMask) => Security.Has(this, permissionMask);
        public SPFolder RootFolder => Wrap<SPFolder>(X);
        /// <summary>
        /// This stub always gives an empty collection. SharePoint returns the files in the web's
        /// root folder.
        /// </summary>
        public SPFileCollection Files => Many<SPFileCollection>(Enumerable.Empty<XElement>());
        public SPList GetCatalog(SPListTemplateType typeCatalog) => Site.RootWeb.Lists.FirstOrDefault(l => l.BaseTemplate == typeCatalog) ?? throw new ArgumentException("No catalog of type " + typeCatalog + ".");

        public string ServerRelativeUrl { get { var p = Uri.UnescapeDataString(new Uri(Url).AbsolutePath); return p.Length > 1 ? p.TrimEnd('/') : p; } }
        /// <summary>A URL (absolute, server-relative or web-relative) made relative to this web.</summary>
        internal string WebRelative(string url)
        {
            url = Uri.UnescapeDataString(url ?? "");
            if (url.Contains("://")) url = FarmFile.Under(url, Url) ? url.Substring(Math.Min(url.Length, Url.TrimEnd('/').Length)) : new Uri(url).AbsolutePath;
            if (url.StartsWith("/") && FarmFile.Under(url, ServerRelativeUrl)) url = url.Substring(ServerRelativeUrl.TrimEnd('/').Length);
            return url.Trim('/');
        }
        /// <summary>The folder element (web, list or folder item) at the web-relative path, else null.</summary>
        internal XElement FindFolder(string rel)
        {
            if (rel == "") return X;
            var list = X.Elements("List").Where(l => FarmFile.Under(rel, (string)l.Attribute("Url"))).OrderByDescending(l => ((string)l.Attribute("Url")).Length).FirstOrDefault();
            if (list == null) return null;
            XElement f = list;
            foreach (var seg in rel.Substring(((string)list.Attribute("Url")).Length).Split(new[] { '/' }, StringSplitOptions.RemoveEmptyEntries))
                if ((f = f.Elements("Item").FirstOrDefault(i => (string)i.Attribute("FileSystemObjectType") == "Folder" && string.Equals((string)i.Attribute("Name"), seg, StringComparison.OrdinalIgnoreCase))) == null) return null;
            return f;
        }
        internal XElement FindFile(string rel)
        {
            var att = System.Text.RegularExpressions.Regex.Match(rel, "^(.*)/Attachments/([0-9]+)/([^/]+)$");
            if (att.Success)
                return FindFolder(att.Groups[1].Value)?.Descendants("Item").FirstOrDefault(i => (string)i.Attribute("ID") == att.Groups[2].Value)?
                    .Elements("Attachment").FirstOrDefault(a => string.Equals((string)a.Attribute("Name"), att.Groups[3].Value, StringComparison.OrdinalIgnoreCase));
            int cut = rel.LastIndexOf('/');
            var folder = FindFolder(cut < 0 ? "" : rel.Substring(0, cut));
            return folder?.Elements("Item").Elements("File").FirstOrDefault(f => string.Equals((string)f.Attribute("Name"), rel.Substring(cut + 1), StringComparison.OrdinalIgnoreCase));
        }
        /// <summary>The folder at the URL; one whose Exists is False when the web has none.</summary>
        public SPFolder GetFolder(string strUrl) => Wrap<SPFolder>(FindFolder(WebRelative(strUrl)) ?? new XElement("Folder", new XAttribute("Url", WebRelative(strUrl)), new XAttribute("Web", Url)));
        public SPFolder GetFolder(Guid uniqueId) => Wrap<SPFolder>(X.Descendants("Item").FirstOrDefault(i => SPChange.Id(i, "UniqueId") == uniqueId));
        public SPFile GetFile(string strUrl) => Wrap<SPFile>(FindFile(WebRelative(strUrl)) ?? new XElement("File", new XAttribute("Url", WebRelative(strUrl))));
        public SPFile GetFile(Guid uniqueId) => Wrap<SPFile>(X.Descendants("File").FirstOrDefault(f => SPChange.Id(f, "UniqueId") == uniqueId || SPChange.Id(f.Parent, "UniqueId") == uniqueId));
        public SPListItem GetListItem(string strUrl)
        {
            var rel = WebRelative(strUrl);
            return Wrap<SPListItem>(FindFile(rel)?.Parent ?? FindFolder(rel)?.AncestorsAndSelf("Item").FirstOrDefault()) ?? throw new FileNotFoundException("No item at " + strUrl);
        }
        public SPChangeCollection GetChanges(SPChangeQuery query) => SPChangeCollection.Of(this, query, X.Descendants().Where(e => e.Name.LocalName.StartsWith("Change") && e.Ancestors("Web").First() == X));
        /// <summary>Usage of this web (its Hit elements), summed by page URL or by user.</summary>
        public DataTable GetUsageData(SPUsageReportType type, SPUsagePeriodType period)
        {
            // The period argument is ignored in this stub, so day and lastMonth build the same
            // table from all Hit elements. SharePoint uses it to choose the reporting period.
            var t = new DataTable("Usage");
            if (type == SPUsageReportType.url) { t.Columns.Add("Page"); t.Columns.Add("Folder"); } else t.Columns.Add("User");
            t.Columns.Add("Total Hits", typeof(int)); t.Columns.Add("Recent Month Hits", typeof(int)); t.Columns.Add("Most Recent Day", typeof(DateTime)); t.Columns.Add("Most Recent Day Hits", typeof(int));
            var hits = X.Elements("Hit").Select(h => new { Url = ((string)h.Attribute("Url") ?? "").Trim('/'), User = (string)h.Attribute("User") ?? "", Time = (DateTime)Convert((string)h.Attribute("Time"), typeof(DateTime)) });
            foreach (var g in hits.GroupBy(h => type == SPUsageReportType.url ? h.Url : h.User, StringComparer.OrdinalIgnoreCase))
            {
                var day = g.Max(h => h.Time).Date;
                var key = new List<object>();
                if (type == SPUsageReportType.url) { int cut = g.Key.LastIndexOf('/'); key.Add(g.Key.Substring(cut + 1)); key.Add(cut < 0 ? "" : g.Key.Substring(0, cut)); } else key.Add(g.Key);
                key.Add(g.Count()); key.Add(g.Count(h => h.Time >= DateTime.UtcNow.AddDays(-31))); key.Add(day); key.Add(g.Count(h => h.Time.Date == day));
                t.Rows.Add(key.ToArray());
            }
            return t;
        }
        /// <summary>
        /// The scope argument is ignored in this stub, and the parts come from WebPart elements of
        /// the page's File element. SharePoint uses the scope to pick shared or personal settings.
        /// </summary>
        public Microsoft.SharePoint.WebPartPages.SPLimitedWebPartManager GetLimitedWebPartManager(string pageUrl, System.Web.UI.WebControls.WebParts.PersonalizationScope scope) => new Microsoft.SharePoint.WebPartPages.SPLimitedWebPartManager(FindFile(WebRelative(pageUrl)), this);
        public void Close() { }
        public void Dispose() { }
        public enum WebAnonymousState { Disabled, Enabled, On }
    }

    /// <summary>Permissions from the farm file: role assignments (Member, Roles) and role definitions (Name, BasePermissions).</summary>
    internal static class Security
    {
        internal static XElement Holder(XElement e) => e.AncestorsAndSelf().FirstOrDefault(a => a.Elements("RoleAssignment").Any());
        internal static IEnumerable<XElement> Definitions(XElement e) => e.AncestorsAndSelf().Select(a => a.Elements("RoleDefinition")).FirstOrDefault(d => d.Any()) ?? Enumerable.Empty<XElement>();
        internal static SPRoleAssignmentCollection Assignments(FarmObject o) => o.Many<SPRoleAssignmentCollection>(Holder(o.X)?.Elements("RoleAssignment") ?? Enumerable.Empty<XElement>());
        internal static bool Has(FarmObject o, SPBasePermissions mask)
        {
            var site = o.SiteX;
            var login = FarmFile.CurrentUser;
            var user = site?.Elements("User").FirstOrDefault(u => string.Equals((string)u.Attribute("LoginName"), login, StringComparison.OrdinalIgnoreCase));
            if (user != null && (string)user.Attribute("IsSiteAdmin") == "true") return true;
            var groups = site?.Elements("Group").Where(g => ((string)g.Attribute("Users") ?? "").Split(';').Any(m => string.Equals(m.Trim(), login, StringComparison.OrdinalIgnoreCase))).Select(g => (string)g.Attribute("Name")).ToList() ?? new List<string>();
            SPBasePermissions granted = 0;
            foreach (SPRoleAssignment ra in Assignments(o))
                if (string.Equals(ra.A("Member"), login, StringComparison.OrdinalIgnoreCase) || groups.Contains(ra.A("Member"), StringComparer.OrdinalIgnoreCase))
                    foreach (SPRoleDefinition rd in ra.RoleDefinitionBindings) granted |= rd.BasePermissions;
            return (granted & mask) == mask;
        }
    }

    public class SPList : FarmObject
    {
        public Guid ID => Get<Guid>();
        public string Title => S();
        public string Description => S();
        public SPListTemplateType BaseTemplate => Get<SPListTemplateType>();
        public SPBaseType BaseType => Get<SPBaseType>();
        public DateTime Created => Get<DateTime>();
        /// <summary>A list that no item changed or left since it was made reads its creation date, as SharePoint does.</summary>
        public DateTime LastItemModifiedDate => A("LastItemModifiedDate") == null ? Created : Get<DateTime>();
        public DateTime LastItemDeletedDate => A("LastItemDeletedDate") == null ? Created : Get<DateTime>();
        public string DefaultViewUrl => S();
        public bool AllowEveryoneViewItems => Get<bool>();
        public bool ContentTypesEnabled => Get<bool>();
        public bool EnableAttachments => Get<bool>();
        public bool EnableFolderCreation => Get<bool>();
        public bool EnableMinorVersions => Get<bool>();
        public bool EnableSyndication => Get<bool>();
        public bool EnableVersioning => Get<bool>();
        public bool ForceCheckout => Get<bool>();
        public bool OnQuickLaunch => Get<bool>();
        public int MajorVersionLimit => Get<int>();
        public int MajorWithMinorVersionsLimit => Get<int>();
        public int ItemCount => X.Descendants("Item").Count();
        public SPUser Author => UserRef("Author");
        public SPWeb ParentWeb => Up<SPWeb>("Web");
        public SPListCollection Lists => ParentWeb.Lists;
        public SPFolder RootFolder => Wrap<SPFolder>(X);
        public SPFieldCollection Fields => Many<SPFieldCollection>(X.Elements("Field"));
        public SPViewCollection Views => Many<SPViewCollection>(X.Elements("View"));
        public SPWorkflowAssociationCollection WorkflowAssociations => Many<SPWorkflowAssociationCollection>(X.Elements("WorkflowAssociation"));
        public SPAudit Audit => Wrap<SPAudit>(X);
        public bool HasUniqueRoleAssignments => X.Elements("RoleAssignment").Any();
        public SPRoleAssignmentCollection RoleAssignments => Security.Assignments(this);
        /// <summary>All items of the list and its folders; folders themselves are not items here.</summary>
        public SPListItemCollection Items => Many<SPListItemCollection>(X.Descendants("Item").Where(i => (string)i.Attribute("FileSystemObjectType") != "Folder"));
        public SPListItem GetItemById(int id) => Wrap<SPListItem>(X.Descendants("Item").FirstOrDefault(i => (string)i.Attribute("ID") == id.ToString(CultureInfo.InvariantCulture))) ?? throw new ArgumentException("Item does not exist.");
        public SPListItem GetItemByUniqueId(Guid uniqueId) => Wrap<SPListItem>(X.Descendants("Item").FirstOrDefault(i => SPChange.Id(i, "UniqueId") == uniqueId)) ?? throw new ArgumentException("Item does not exist.");
        /// <summary>Items matching the query's CAML Where (Eq, Neq, And, Or on item values); Scope="Recursive" includes subfolders.</summary>
        public SPListItemCollection GetItems(SPQuery query)
        {
            var items = (query.ViewAttributes ?? "").Contains("Recursive") ? X.Descendants("Item") : X.Elements("Item");
            var where = string.IsNullOrEmpty(query.Query) ? null : XElement.Parse("<Query>" + query.Query + "</Query>").Element("Where")?.Elements().FirstOrDefault();
            return Many<SPListItemCollection>(items.Where(i => where == null || SPQuery.Match(where, i)));
        }
        public SPChangeCollection GetChanges(SPChangeQuery query) => SPChangeCollection.Of(this, query, X.Descendants().Where(e => e.Name.LocalName.StartsWith("Change")));
    }

    public class SPDocumentLibrary : SPList { }

    public class SPQuery
    {
        public string Query { get; set; }
        public string ViewAttributes { get; set; }
        internal static bool Match(XElement c, XElement item)
        {
            string Value() => (string)item.Attribute((string)c.Element("FieldRef")?.Attribute("Name") ?? "") ?? "";
            switch (c.Name.LocalName)
            {
                case "And": return c.Elements().All(k => Match(k, item));
                case "Or": return c.Elements().Any(k => Match(k, item));
                case "Eq": return Value() == (string)c.Element("Value");
                case "Neq": return Value() != (string)c.Element("Value");
                // This stub supports only Eq, Neq, And and Or, and throws NotSupportedException
                // for any other CAML element such as Gt, Lt, Contains or IsNull. It also compares
                // raw attribute strings rather than typed field values, and lets And and Or take
                // any number of children. SharePoint supports the full set of comparison elements.
                default: throw new NotSupportedException("CAML element " + c.Name.LocalName);
            }
        }
    }

    /// <summary>A folder: the web's root (a Web element), a list's root folder (a List element) or a folder item.</summary>
    public class SPFolder : FarmObject
    {
        string Kind => X.Name.LocalName;
        public string Name => Kind == "Web" ? "" : Kind == "Item" ? S() : Url.Substring(Url.LastIndexOf('/') + 1);
        public string Url => Kind == "Web" ? "" : Kind == "Item" ? Wrap<SPFolder>(X.Parent).Url + "/" + S("Name") : S();
        public string ServerRelativeUrl => (ParentWeb?.ServerRelativeUrl ?? "").TrimEnd('/') + "/" + Url;
        public bool Exists => X.Parent != null;
        public Guid UniqueId => Get<Guid>();
        public SPWeb ParentWeb => Up<SPWeb>("Web") ?? (A("Web") == null ? null : new SPSite(A("Web")).OpenWeb());
        public SPFolder ParentFolder => Kind == "Web" || !Exists ? null : Wrap<SPFolder>(X.Parent);
        public SPListItem Item => Kind == "Item" ? Wrap<SPListItem>(X) : null;
        public SPFileCollection Files => Many<SPFileCollection>(X.Elements("Item").Elements("File"));
        public SPFolderCollection SubFolders => Many<SPFolderCollection>(Kind == "Web" ? X.Elements("List") : X.Elements("Item").Where(i => (string)i.Attribute("FileSystemObjectType") == "Folder"));
    }

    public class SPFolderCollection : FarmCollection<SPFolder> { }

    /// <summary>A file: a File element inside its list item.</summary>
    public class SPFile : FarmObject
    {
        public string Name => S();
        public string Title => S();
        public string Url => X.Parent == null ? S() : (ParentFolder.Url + "/" + Name).TrimStart('/');
        public string ServerRelativeUrl => (Item?.ParentList.ParentWeb.ServerRelativeUrl ?? "").TrimEnd('/') + "/" + Url;
        public bool Exists => X.Parent != null;
        public long Length => Get<long>();
        public long TotalLength => Get<long>();
        public int MajorVersion => Get<int>();
        public int MinorVersion => Get<int>();
        public DateTime TimeCreated => Get<DateTime>();
        public DateTime TimeLastModified => Get<DateTime>();
        public DateTime CheckedOutDate => Get<DateTime>();
        public SPCheckOutStatus CheckOutStatus => Get<SPCheckOutStatus>();
        public SPUser Author => UserRef("Author");
        public SPUser ModifiedBy => UserRef("ModifiedBy");
        public SPUser CheckedOutBy => UserRef("CheckedOutBy");
        public SPListItem Item => X.Parent == null ? null : Wrap<SPListItem>(X.Parent);
        public SPFolder ParentFolder => X.Parent == null ? null : Wrap<SPFolder>(X.Parent.Parent);
        public SPFileVersionCollection Versions => Many<SPFileVersionCollection>(X.Elements("Version"));
        public enum SPCheckOutStatus { None, Online, Offline, LongTerm, ShortTerm }
    }

    /// <summary>Files of a folder. Add and Delete change the farm file and the file store folder it names.</summary>
    public class SPFileCollection : FarmCollection<SPFile>
    {
        SPWeb Web => FarmObject.Wrap<SPWeb>(Owner.AncestorsAndSelf("Web").First());
        string Rel(string url) => url.Contains("://") || url.StartsWith("/") || Owner.Name == "Web" ? Web.WebRelative(url) : (FarmObject.Wrap<SPFolder>(Owner).Url + "/" + url).Trim('/');
        static string Store(SPFile f) => Path.Combine(FarmFile.FileStore, f.ServerRelativeUrl.TrimStart('/').Replace('/', Path.DirectorySeparatorChar));

        public SPFile Add(string urlOfFile, byte[] file, bool overwrite)
        {
            var rel = Rel(urlOfFile);
            int cut = rel.LastIndexOf('/');
            var name = rel.Substring(cut + 1);
            var folder = Web.FindFolder(cut < 0 ? "" : rel.Substring(0, cut));
            // A file cannot be added at the web's own root in this stub. The folder must sit
            // inside a list, otherwise DirectoryNotFoundException is thrown, whereas SharePoint
            // lets files be added to a web's root folder.
            if (folder == null || folder.Name == "Web") throw new DirectoryNotFoundException("The folder of " + urlOfFile + " does not exist.");
            var now = DateTime.UtcNow.ToString("o");
            var user = FarmFile.CurrentUser;
            var el = Web.FindFile(rel);
            if (el != null)
            {
                if (!overwrite) throw new IOException("A file with the name " + rel + " already exists.");
                if ((string)el.AncestorsAndSelf("List").First().Attribute("EnableVersioning") == "true")
                    el.AddFirst(new XElement("Version", new XAttribute("Created", (string)el.Attribute("TimeLastModified") ?? ""), new XAttribute("CreatedBy", (string)el.Attribute("ModifiedBy") ?? ""), new XAttribute("Size", (string)el.Attribute("Length") ?? "0")));
                el.SetAttributeValue("MajorVersion", ((int?)el.Attribute("MajorVersion") ?? 0) + 1);
            }
            else
            {
                var list = folder.AncestorsAndSelf("List").First();
                int id = list.Descendants("Item").Select(i => (int?)i.Attribute("ID") ?? 0).DefaultIfEmpty(0).Max() + 1;
                el = new XElement("File", new XAttribute("Name", name), new XAttribute("UniqueId", Guid.NewGuid()), new XAttribute("TimeCreated", now), new XAttribute("Author", user), new XAttribute("MajorVersion", 1), new XAttribute("MinorVersion", 0));
                folder.Add(new XElement("Item", new XAttribute("ID", id), new XAttribute("UniqueId", Guid.NewGuid()), new XAttribute("Name", name), new XAttribute("Title", Path.GetFileNameWithoutExtension(name)),
                    new XAttribute("Created", now), new XAttribute("Modified", now), new XAttribute("Author", user), new XAttribute("Editor", user), el));
            }
            el.SetAttributeValue("Length", file.Length);
            el.SetAttributeValue("TimeLastModified", now);
            el.SetAttributeValue("ModifiedBy", user);
            var f = FarmObject.Wrap<SPFile>(el);
            Directory.CreateDirectory(Path.GetDirectoryName(Store(f)));
            // The bytes go to a disk folder under FarmFile.FileStore, and the farm file is saved
            // at once. SharePoint stores file content in the content database.
            File.WriteAllBytes(Store(f), file);
            FarmFile.Save();
            return f;
        }

        public void Delete(string urlOfFile)
        {
            var el = Web.FindFile(Rel(urlOfFile)) ?? throw new FileNotFoundException("The file " + urlOfFile + " does not exist.");
            var f = FarmObject.Wrap<SPFile>(el);
            var path = Store(f);
            el.Parent.Remove();
            if (File.Exists(path)) File.Delete(path);
            FarmFile.Save();
        }
    }

    public class SPFileVersion : FarmObject
    {
        public DateTime Created => Get<DateTime>();
        public SPUser CreatedBy => UserRef("CreatedBy");
        public int Size => Get<int>();
    }
    public class SPFileVersionCollection : FarmCollection<SPFileVersion> { }

    /// <summary>A list item: its attributes are its field values by internal name.</summary>
    public class SPListItem : FarmObject
    {
        public int ID => Get<int>();
        public Guid UniqueId => Get<Guid>();
        public string Title => S();
        public string Name => A("Name") ?? Title;
        public string Url => File.Exists ? File.Url : FileSystemObjectType == SPFileSystemObjectType.Folder ? Folder.Url : ParentList.RootFolder.Url + "/" + ID + "_.000";
        public SPFileSystemObjectType FileSystemObjectType => Get<SPFileSystemObjectType>();
        public bool HasPublishedVersion => Get<bool>();
        public SPList ParentList => Up<SPList>("List");
        public SPFile File => Kid<SPFile>("File") ?? Wrap<SPFile>(new XElement("File"));
        SPFolder Folder => Wrap<SPFolder>(X);
        public SPFieldCollection Fields => ParentList.Fields;
        public SPContentType ContentType => ParentList.ParentWeb.ContentTypes.FirstOrDefault(c => c.Name == A("ContentType"));
        public SPAttachmentCollection Attachments => new SPAttachmentCollection(this);
        public SPWorkflowCollection Workflows => Many<SPWorkflowCollection>(X.Elements("Workflow"));
        public bool HasUniqueRoleAssignments => X.Elements("RoleAssignment").Any();
        public SPRoleAssignmentCollection RoleAssignments => Security.Assignments(this);
        /// <summary>
        /// In this stub, each value comes back as the raw attribute string, or null when the item
        /// has no such attribute. SharePoint returns typed values and throws ArgumentException for
        /// a field name the list does not have.
        /// </summary>
        public object this[string fieldName] => A(fieldName);
        public object this[Guid fieldId] => A(Fields[fieldId].InternalName);
        public object this[int index] => A(Fields[index].InternalName);
    }
    public class SPListItemCollection : FarmCollection<SPListItem> { }

    public class SPAttachmentCollection : IEnumerable<string>
    {
        readonly SPListItem _item;
        internal SPAttachmentCollection(SPListItem item) { _item = item; }
        List<string> Names => _item.X.Elements("Attachment").Select(a => (string)a.Attribute("Name")).ToList();
        public int Count => Names.Count;
        public string UrlPrefix => _item.ParentList.ParentWeb.Url.TrimEnd('/') + "/" + _item.ParentList.RootFolder.Url + "/Attachments/" + _item.ID + "/";
        public IEnumerator<string> GetEnumerator() => Names.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    public class SPField : FarmObject
    {
        public Guid Id => Get<Guid>();
        public string Title => S();
        public string InternalName => S();
        public string Description => S();
        public string DefaultValue => S();
        public string Group => S();
        public string TypeDisplayName => S();
        public SPFieldType Type => Get<SPFieldType>();
        public bool Hidden => Get<bool>();
        public bool ReadOnlyField => Get<bool>();
        public bool Required => Get<bool>();
        public bool PushChangesToLists => Get<bool>();
        public bool UsedInWebContentTypes => Get<bool>();
        public int Version => Get<int>();
    }
    public class SPFieldCollection : FarmCollection<SPField> { }

    public class SPView : FarmObject
    {
        public Guid ID => Get<Guid>();
        public string Title => S();
        public string Url => S();
        public string Type => S();
        public bool DefaultView => Get<bool>();
        public bool Paged => Get<bool>();
        public uint RowLimit => Get<uint>();
    }
    public class SPViewCollection : FarmCollection<SPView> { }

    public class SPContentTypeId
    {
        readonly string _id;
        public SPContentTypeId(string id) { _id = id ?? ""; }
        public override string ToString() => _id;
        public override bool Equals(object obj) => obj is SPContentTypeId o && string.Equals(o._id, _id, StringComparison.OrdinalIgnoreCase);
        public override int GetHashCode() => _id.ToUpperInvariant().GetHashCode();
    }
    public class SPContentType : FarmObject
    {
        public SPContentTypeId Id => new SPContentTypeId(S());
        public string Name => S();
        public string Description => S();
        public string Group => S();
        public string DocumentTemplate => S();
        public string DocumentTemplateUrl => S();
        public bool ReadOnly => Get<bool>();
        public int Version => Get<int>();
        public SPFieldCollection Fields => Many<SPFieldCollection>(X.Elements("Field"));
    }
    public class SPContentTypeCollection : FarmCollection<SPContentType>
    {
        public SPContentType this[SPContentTypeId id] => L.FirstOrDefault(c => c.Id.Equals(id));
    }

    public class SPListCollection : FarmCollection<SPList>
    {
        public bool IncludeRootFolder { get; set; }
        public SPWeb Web => FarmObject.Wrap<SPWeb>(Owner);
    }
    public class SPWebCollection : FarmCollection<SPWeb> { }

    public class SPListTemplate : FarmObject
    {
        public string Name => S();
        public string InternalName => S();
        public string Description => S();
        public string DocumentTemplate => S();
        public SPListTemplateType Type => Get<SPListTemplateType>();
        public SPBaseType BaseType => Get<SPBaseType>();
        public int CategoryType => Get<int>();
        public bool IsCustomTemplate => Get<bool>();
        public bool OnQuickLaunch => Get<bool>();
    }
    public class SPListTemplateCollection : FarmCollection<SPListTemplate> { }

    public class SPWebTemplate : FarmObject { public string Name => S(); public string Title => S(); }
    public class SPWebTemplateCollection : FarmCollection<SPWebTemplate> { }

    /// <summary>A user or group that permissions can name.</summary>
    public class SPMember : FarmObject { public int ID => Get<int>(); }
    public class SPPrincipal : SPMember { public string Name => S(); }

    public class SPUser : SPPrincipal
    {
        public string LoginName => S();
        public string Email => S();
        public bool IsDomainGroup => Get<bool>();
        public bool IsSiteAdmin => Get<bool>();
        public string Xml => X.ToString();
        /// <summary>A user is named by its login, as permissions name it.</summary>
        public override string ToString() => LoginName;
    }
    public class SPUserCollection : FarmCollection<SPUser> { }

    public class SPGroup : SPPrincipal
    {
        public string Description => S();
        public bool AllowMembersEditMembership => Get<bool>();
        public bool AllowRequestToJoinLeave => Get<bool>();
        public bool AutoAcceptRequestToJoinLeave => Get<bool>();
        public bool OnlyAllowMembersViewMembership => Get<bool>();
        public SPMember Owner => Ref<SPMember>(SiteX, "User", A("Owner")) ?? Ref<SPMember>(SiteX, "Group", A("Owner"));
        /// <summary>The site users that the Users attribute lists, separated by semicolons.</summary>
        public SPUserCollection Users => Many<SPUserCollection>(SiteX.Elements("User").Where(u => S("Users").Split(';').Any(m => Matches(u, m.Trim()))));
    }
    public class SPGroupCollection : FarmCollection<SPGroup> { }

    public class SPRoleDefinition : FarmObject
    {
        public string Name => S();
        public string Description => S();
        public SPBasePermissions BasePermissions => Get<SPBasePermissions>();
    }
    public class SPRoleDefinitionCollection : FarmCollection<SPRoleDefinition> { }
    public class SPRoleDefinitionBindingCollection : FarmCollection<SPRoleDefinition> { }

    /// <summary>A RoleAssignment element: Member names a site user or group, Roles the role definitions (semicolons).</summary>
    public class SPRoleAssignment : FarmObject
    {
        public SPPrincipal Member => Ref<SPPrincipal>(SiteX, "User", A("Member")) ?? Ref<SPPrincipal>(SiteX, "Group", A("Member"));
        public SPRoleDefinitionBindingCollection RoleDefinitionBindings => Many<SPRoleDefinitionBindingCollection>(Security.Definitions(X).Where(d => S("Roles").Split(';').Any(r => Matches(d, r.Trim()))));
    }
    public class SPRoleAssignmentCollection : FarmCollection<SPRoleAssignment> { }

    public class SPFeature : FarmObject
    {
        public Guid DefinitionId => Get<Guid>("Id");
        public SPFeatureDefinition Definition => SPFarm.Local.FeatureDefinitions[DefinitionId];
    }
    public class SPFeatureCollection : FarmCollection<SPFeature> { }
    public class SPFeatureDependency : FarmObject { public Guid FeatureId => Get<Guid>(); }
    public class SPFeatureDependencyCollection : FarmCollection<SPFeatureDependency> { }

    public class SPAlert : FarmObject
    {
        public Guid ID => Get<Guid>();
        public string Title => S();
        public DateTime AlertTime => Get<DateTime>();
        public SPAlertFrequency AlertFrequency => Get<SPAlertFrequency>();
        public SPAlertType AlertType => Get<SPAlertType>();
        public SPEventType EventType => Get<SPEventType>();
        public SPAlertStatus Status => Get<SPAlertStatus>();
        public SPUser User => UserRef("User");
        public SPList List => Wrap<SPWeb>(WebX).Lists.FirstOrDefault(l => l.ID == Get<Guid>("ListId"));
        public SPListItem Item => A("ItemId") == null ? null : List?.GetItemById(Get<int>("ItemId"));
        /// <summary>
        /// This stub builds a fresh bag from the element's attributes on each read, so changes to
        /// it are not kept. SharePoint's alert properties persist once the alert is updated.
        /// </summary>
        public new SPPropertyBag Properties { get { var b = new SPPropertyBag(); foreach (var a in X.Attributes()) b[a.Name.LocalName] = a.Value; return b; } }
    }
    public class SPAlertCollection : FarmCollection<SPAlert> { }
    public class SPPropertyBag : StringDictionary { }

    public class SPRecycleBinItem : FarmObject
    {
        public string Title => S();
        public string DeletedByName => S();
        public DateTime DeletedDate => Get<DateTime>();
        public long Size => Get<long>();
    }
    public class SPRecycleBinItemCollection : FarmCollection<SPRecycleBinItem> { }

    public class SPRegionalSettings : FarmObject
    {
        public static SPLanguage GlobalServerLanguage => new SPLanguage { X = FarmFile.Root };
        public uint LocaleId => Get<uint>();
        public short CalendarType => Get<short>();
        public short AlternateCalendarType => Get<short>();
        public uint FirstDayOfWeek => Get<uint>();
        public short FirstWeekOfYear => Get<short>();
        public bool Time24 => Get<bool>();
        public short WorkDayStartHour => Get<short>();
        public short WorkDayEndHour => Get<short>();
        public short WorkDays => Get<short>();
        public SPTimeZone TimeZone => Inherited<SPTimeZone>("TimeZone");
        public SPLocaleCollection Locales => Many<SPLocaleCollection>(FarmFile.Root.Elements("Locale"));
    }
    /// <summary>A TimeZone element: Description and UtcOffset in minutes.</summary>
    public class SPTimeZone : FarmObject
    {
        public string Description => S();
        /// <summary>
        /// This stub adds the fixed UtcOffset minutes and applies no daylight saving rules.
        /// SharePoint's conversion follows the time zone's daylight rules, so summer dates can
        /// differ by an hour.
        /// </summary>
        public DateTime UTCToLocalTime(DateTime date) => date.AddMinutes(Get<int>("UtcOffset"));
    }
    public class SPLanguage : FarmObject { public int LCID => Get<int>(); }
    public class SPLocale : FarmObject { public int LCID => Get<int>(); public string DisplayName => S(); }
    public class SPLocaleCollection : FarmCollection<SPLocale> { }

    /// <summary>Audit settings (AuditFlags) of a site, web or list, and the site's AuditEntry elements.</summary>
    public class SPAudit : FarmObject
    {
        public SPAuditMaskType AuditFlags { get => Get<SPAuditMaskType>(); set => Set(value.ToString()); }
        public void Update() => FarmFile.Save();
        public SPAuditEntryCollection GetEntries(SPAuditQuery query) =>
            Many<SPAuditEntryCollection>((query.Site?.X ?? SiteX).Descendants("AuditEntry").Where(e => query.Keeps(Wrap<SPAuditEntry>(e))));
    }
    public class SPAuditQuery
    {
        internal SPSite Site;
        readonly List<SPAuditEventType> _events = new List<SPAuditEventType>();
        SPList _list;
        DateTime? _start, _end;
        public SPAuditQuery(SPSite site) { Site = site; }
        public void AddEventRestriction(SPAuditEventType type) => _events.Add(type);
        public void RestrictToList(SPList list) => _list = list;
        public void SetRangeStart(DateTime start) => _start = start;
        public void SetRangeEnd(DateTime end) => _end = end;
        internal bool Keeps(SPAuditEntry e) =>
            (_events.Count == 0 || _events.Contains(e.Event)) && (_start == null || e.Occurred >= _start) && (_end == null || e.Occurred <= _end)
            && (_list == null || e.ItemId == _list.ID || e.DocLocation.TrimStart('/').StartsWith(_list.RootFolder.ServerRelativeUrl.TrimStart('/'), StringComparison.OrdinalIgnoreCase));
    }
    public class SPAuditEntry : FarmObject
    {
        public string DocLocation => S();
        public SPAuditEventType Event => Get<SPAuditEventType>();
        public string EventData => S();
        public Guid ItemId => Get<Guid>();
        public SPAuditItemType ItemType => Get<SPAuditItemType>();
        public DateTime Occurred => Get<DateTime>();
        public Guid SiteId => Up<SPSite>("Site").ID;
        public int UserId => Get<int>();
    }
    public class SPAuditEntryCollection : FarmCollection<SPAuditEntry> { }

    /// <summary>One change of the change log: elements ChangeItem, ChangeFile, ChangeList, ... with ChangeType and Time.</summary>
    public class SPChange : FarmObject
    {
        public SPChangeType ChangeType => Get<SPChangeType>();
        public DateTime Time => Get<DateTime>();
        internal static Guid Id(XElement e, string n) => Guid.TryParse((string)e?.Attribute(n), out var g) ? g : Guid.Empty;
    }
    public class SPChangeItem : SPChange { public int Id => Get<int>(); public Guid ListId => Get<Guid>(); public Guid UniqueId => Get<Guid>(); }
    public class SPChangeFile : SPChange { public Guid UniqueId => Get<Guid>(); }
    public class SPChangeFolder : SPChange { public Guid UniqueId => Get<Guid>(); }
    public class SPChangeList : SPChange { }
    public class SPChangeWeb : SPChange { }
    public class SPChangeAlert : SPChange { public Guid Id => Get<Guid>(); }
    public class SPChangeView : SPChange { public Guid Id => Get<Guid>(); }
    public class SPChangeField : SPChange { public Guid Id => Get<Guid>(); }
    public class SPChangeUser : SPChange { public int Id => Get<int>(); }
    public class SPChangeGroup : SPChange { public int Id => Get<int>(); }
    public class SPChangeContentType : SPChange { public SPContentTypeId Id => new SPContentTypeId(S()); }

    public class SPChangeToken
    {
        internal DateTime Time;
        /// <summary>
        /// The scope and scopeId arguments are dropped in this stub, and only the change time is
        /// kept. SharePoint's token also records the scope and the id of the scope object.
        /// </summary>
        public SPChangeToken(SPChangeCollection.CollectionScope scope, Guid scopeId, DateTime changeTime) { Time = changeTime; }
    }

    /// <summary>Which changes GetChanges returns: by change type (Add, Update, Delete) and object type (Item, File, List, ...), after ChangeTokenStart up to ChangeTokenEnd.</summary>
    public class SPChangeQuery
    {
        readonly bool _allChangeTypes, _allObjectTypes;
        public SPChangeQuery(bool allObjectTypes, bool allChangeTypes) { _allObjectTypes = allObjectTypes; _allChangeTypes = allChangeTypes; }
        public SPChangeToken ChangeTokenStart { get; set; }
        public SPChangeToken ChangeTokenEnd { get; set; }
        public bool Add { get; set; }
        public bool Update { get; set; }
        public bool Delete { get; set; }
        public bool Item { get; set; }
        public bool File { get; set; }
        public bool Folder { get; set; }
        public bool List { get; set; }
        public bool Web { get; set; }
        public bool Alert { get; set; }
        public bool View { get; set; }
        public bool Field { get; set; }
        public bool User { get; set; }
        public bool Group { get; set; }
        public bool ContentType { get; set; }
        bool Flag(string name) => (bool?)GetType().GetProperty(name)?.GetValue(this) ?? false;
        internal bool Keeps(SPChange c) =>
            (_allObjectTypes || Flag(c.X.Name.LocalName.Substring("Change".Length))) && (_allChangeTypes || Flag(c.ChangeType.ToString()))
            && (ChangeTokenStart == null || c.Time > ChangeTokenStart.Time) && (ChangeTokenEnd == null || c.Time <= ChangeTokenEnd.Time);
    }

    /// <summary>Changes in time order, at most 1000 a batch; LastChangeToken continues after the batch.</summary>
    public class SPChangeCollection : FarmCollection<SPChange>
    {
        public SPChangeToken LastChangeToken { get; private set; }
        internal static SPChangeCollection Of(FarmObject scope, SPChangeQuery query, IEnumerable<XElement> xs)
        {
            var c = scope.Many<SPChangeCollection>(xs);
            c.L = c.L.Where(query.Keeps).OrderBy(x => x.Time).Take(1000).ToList();
            // In this stub, the returned token always names the Web scope with an empty id,
            // whatever object GetChanges was called on. It carries only the time of the last
            // change in the batch, or the start token's time when the batch is empty.
            c.LastChangeToken = new SPChangeToken(CollectionScope.Web, Guid.Empty, c.L.Count > 0 ? c.L.Last().Time : query.ChangeTokenStart?.Time ?? DateTime.MinValue);
            return c;
        }
        public enum CollectionScope { ContentDB, Site, Web, List }
    }

    public enum SPListTemplateType
    {
        InvalidType = -1, GenericList = 100, DocumentLibrary = 101, Survey = 102, Links = 103, Announcements = 104, Contacts = 105, Events = 106, Tasks = 107,
        DiscussionBoard = 108, PictureLibrary = 109, DataSources = 110, WebTemplateCatalog = 111, UserInformation = 112, WebPartCatalog = 113, ListTemplateCatalog = 114,
        XMLForm = 115, MasterPageCatalog = 116, NoCodeWorkflows = 117, WorkflowProcess = 118, WebPageLibrary = 119, CustomGrid = 120, DataConnectionLibrary = 130,
        WorkflowHistory = 140, GanttTasks = 150, Meetings = 200, Agenda = 201, MeetingUser = 202, Decision = 204, MeetingObjective = 207, ThingsToBring = 211,
        HomePageLibrary = 212, Posts = 301, Comments = 302, Categories = 303, IssueTracking = 1100, AdminTasks = 1200
    }
    public enum SPBaseType { GenericList, DocumentLibrary, DiscussionBoard, Survey, Issue }
    [Flags]
    public enum SPBasePermissions : ulong
    {
        ViewListItems = 1, ManageLists = 2, ViewPages = 4, BrowseDirectories = 8, ViewUsageData = 16, ManageWeb = 32, EnumeratePermissions = 64, BrowseUserInfo = 128
    }
    [Flags]
    public enum SPAuditMaskType
    {
        CheckOut = 1, CheckIn = 2, View = 4, Delete = 8, Update = 16, ProfileChange = 32, ChildDelete = 64, SchemaChange = 128,
        SecurityChange = 256, Undelete = 512, Workflow = 1024, Copy = 2048, Move = 4096, Search = 8192
    }
    public enum SPAuditEventType
    {
        CheckOut, CheckIn, View, Delete, Update, ProfileChange, ChildDelete, SchemaChange, SecGroupCreate, SecGroupDelete, SecGroupMemberAdd, SecGroupMemberDel,
        SecRoleDefCreate, SecRoleDefDelete, SecRoleDefModify, SecRoleBindUpdate, SecRoleBindInherit, SecRoleBindBreakInherit, Undelete, Copy, Move, Search
    }
    public enum SPAuditItemType { Document, ListItem, List, Folder, Web, Site }
    public enum SPChangeType
    {
        Add, Update, Delete, Rename, MoveAway, MoveInto, Restore, RoleAdd, AssignmentAdd, SystemUpdate, MemberAdd, MemberDelete, RoleDelete, RoleUpdate, AssignmentDelete, Navigation
    }
    public enum SPFieldType
    {
        Invalid, Integer, Text, Note, DateTime, Counter, Choice, Lookup, Boolean, Number, Currency, URL, Computed, Threading, Guid, MultiChoice, GridChoice,
        Calculated, File, Attachments, User, Recurrence, CrossProjectLink, ModStat, Error, ContentTypeId, WorkflowStatus
    }
    public enum SPFileSystemObjectType { File, Folder }
    public enum SPAlertFrequency { Immediate, Daily, Weekly }
    public enum SPAlertType { List, Item, Custom }
    public enum SPAlertStatus { On, Off, Error }
    public enum SPEventType { Add, Modify, Delete, Discussion, All }
    public enum SPUsageReportType { user, url }
    public enum SPUsagePeriodType { day, lastMonth }
}
