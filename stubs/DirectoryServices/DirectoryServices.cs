// Stand-in for Windows' ADSI-backed System.DirectoryServices: an assembly of that name holding
// only the types and members that the parts call. It hands the LDAP work to Mono's
// Novell.Directory.Ldap and talks to the server that a path names: "LDAP://host[:port]/DN" and
// "GC://host[:port]/DN" both go to LDAP on that host. A path without a host goes to the
// appSettings System.DirectoryServices.DefaultLdapHost and DefaultLdapPort, else the environment
// variables LDAP_HOST and LDAP_PORT, else 127.0.0.1:389. An empty DN is the server's default
// naming context; "RootDSE" is the server's root entry, where DefaultNamingContext and
// RootDomainNamingContext are its first namingContexts. With a Username the connection binds
// simply with that DN and Password, whatever AuthenticationType says; without one, anonymously.
using System.Collections;
using System.Collections.Generic;
using System.Configuration;
using Novell.Directory.Ldap;

namespace System.DirectoryServices
{
    /// <summary>
    /// Only None and Secure are defined, where the library's AuthenticationTypes also has flags
    /// such as Encryption, ReadonlyServer and ServerBind.
    /// </summary>
    [Flags]
    public enum AuthenticationTypes
    {
        None = 0,
        Secure = 1
    }

    public class DirectoryEntry : IDisposable
    {
        private readonly string host;
        private readonly int port;
        private readonly string path;
        private string dn;
        private PropertyCollection properties;

        public string Username { get; set; }
        public string Password { get; set; }
        public AuthenticationTypes AuthenticationType { get; set; }

        public DirectoryEntry() : this("")
        {
        }

        public DirectoryEntry(string path)
        {
            string rest = path ?? "";
            int scheme = rest.IndexOf("://");
            if (scheme >= 0)
                rest = rest.Substring(scheme + 3);
            string server = "";
            int slash = rest.IndexOf('/'), equals = rest.IndexOf('=');
            if (slash >= 0 && (equals < 0 || equals > slash))
            {
                server = rest.Substring(0, slash);
                rest = rest.Substring(slash + 1);
            }
            else if (equals < 0 && !rest.Equals("RootDSE", StringComparison.OrdinalIgnoreCase))
            {
                server = rest;
                rest = "";
            }
            int colon = server.LastIndexOf(':');
            host = colon >= 0 ? server.Substring(0, colon) : server;
            if (host.Length == 0)
                host = ConfigurationManager.AppSettings["System.DirectoryServices.DefaultLdapHost"] ?? Environment.GetEnvironmentVariable("LDAP_HOST") ?? "127.0.0.1";
            string portText = colon >= 0 ? server.Substring(colon + 1) : ConfigurationManager.AppSettings["System.DirectoryServices.DefaultLdapPort"] ?? Environment.GetEnvironmentVariable("LDAP_PORT");
            port = string.IsNullOrEmpty(portText) ? 389 : int.Parse(portText);
            this.path = rest;
        }

        private DirectoryEntry(DirectoryEntry server, string dn) : this(server.host + ":" + server.port + "/" + dn)
        {
            Username = server.Username;
            Password = server.Password;
            AuthenticationType = server.AuthenticationType;
        }

        /// <summary>The entry's relative name as ADSI gives it, e.g. "CN=Ann Lee".</summary>
        public string Name
        {
            get
            {
                Load();
                int end = 0;
                while (end < dn.Length && dn[end] != ',')
                    end += dn[end] == '\\' ? 2 : 1;
                string rdn = dn.Substring(0, Math.Min(end, dn.Length));
                int equals = rdn.IndexOf('=');
                return equals < 0 ? rdn : rdn.Substring(0, equals).ToUpperInvariant() + rdn.Substring(equals);
            }
        }

        public PropertyCollection Properties
        {
            get
            {
                Load();
                return properties;
            }
        }

        private void Load()
        {
            if (properties != null)
                return;
            // A failed connect, bind or read surfaces as Novell's LdapException, where the library
            // throws a COMException (DirectoryServicesCOMException for directory errors).
            LdapConnection connection = Connect();
            try
            {
                bool rootDse = path.Equals("RootDSE", StringComparison.OrdinalIgnoreCase);
                LdapEntry entry = connection.Read(rootDse ? "" : BaseDn(connection), new string[] { "*", "+" });
                Dictionary<string, object[]> values = Values(entry);
                object[] contexts;
                if (rootDse && values.TryGetValue("namingContexts", out contexts) && contexts.Length > 0)
                {
                    values["defaultNamingContext"] = new object[] { contexts[0] };
                    values["rootDomainNamingContext"] = new object[] { contexts[0] };
                }
                dn = entry.DN;
                properties = new PropertyCollection(values);
            }
            finally
            {
                connection.Disconnect();
            }
        }

        internal LdapConnection Connect()
        {
            LdapConnection connection = new LdapConnection();
            connection.Connect(host, port);
            if (!string.IsNullOrEmpty(Username))
                connection.Bind(3, Username, Password ?? "");
            return connection;
        }

        /// <summary>The entry's DN, or the server's first naming context when the path names none.</summary>
        internal string BaseDn(LdapConnection connection)
        {
            if (path.Length > 0)
                return path;
            string[] contexts = connection.Read("", new string[] { "namingContexts" }).getAttribute("namingContexts").StringValueArray;
            return contexts[0];
        }

        /// <summary>Holds no connection between calls, so there is nothing to release.</summary>
        public void Dispose()
        {
        }

        internal DirectoryEntry At(string dn)
        {
            return new DirectoryEntry(this, dn);
        }

        internal static Dictionary<string, object[]> Values(LdapEntry entry)
        {
            Dictionary<string, object[]> values = new Dictionary<string, object[]>(StringComparer.OrdinalIgnoreCase);
            foreach (LdapAttribute attribute in entry.getAttributeSet())
                values[attribute.Name] = attribute.StringValueArray;
            return values;
        }
    }

    public class PropertyCollection
    {
        private readonly Dictionary<string, object[]> values;

        internal PropertyCollection(Dictionary<string, object[]> values)
        {
            this.values = values;
        }

        public PropertyValueCollection this[string propertyName]
        {
            get
            {
                object[] found;
                return new PropertyValueCollection(values.TryGetValue(propertyName, out found) ? found : new object[0]);
            }
        }
    }

    public class PropertyValueCollection
    {
        private readonly object[] values;

        internal PropertyValueCollection(object[] values)
        {
            this.values = values;
        }

        /// <summary>Nothing for no value, the value itself for one, all values as an array for more.</summary>
        public object Value
        {
            get { return values.Length == 0 ? null : values.Length == 1 ? values[0] : values; }
        }
    }

    public class DirectorySearcher : IDisposable
    {
        private readonly DirectoryEntry searchRoot;
        private readonly string filter;
        private readonly string[] propertiesToLoad;

        public DirectorySearcher(DirectoryEntry searchRoot, string filter, string[] propertiesToLoad)
        {
            this.searchRoot = searchRoot;
            this.filter = filter;
            this.propertiesToLoad = propertiesToLoad;
        }

        public DirectoryEntry SearchRoot
        {
            get { return searchRoot; }
        }

        /// <summary>Searches the root entry's whole subtree.</summary>
        public SearchResultCollection FindAll()
        {
            LdapConnection connection = searchRoot.Connect();
            try
            {
                string[] attributes = propertiesToLoad != null && propertiesToLoad.Length > 0 ? propertiesToLoad : null;
                LdapSearchResults found = connection.Search(searchRoot.BaseDn(connection), LdapConnection.SCOPE_SUB, filter, attributes, false);
                SearchResultCollection results = new SearchResultCollection();
                while (found.hasMore())
                {
                    LdapEntry entry = found.next();
                    // These results carry no adspath property, which the library adds to every
                    // SearchResult.
                    results.Add(new SearchResult(searchRoot.At(entry.DN), DirectoryEntry.Values(entry)));
                }
                return results;
            }
            finally
            {
                connection.Disconnect();
            }
        }

        public void Dispose()
        {
        }
    }

    public class SearchResultCollection : ReadOnlyCollectionBase, IDisposable
    {
        internal void Add(SearchResult result)
        {
            InnerList.Add(result);
        }

        /// <summary>
        /// Releases nothing, where the library's Dispose frees the unmanaged search handle; here
        /// all results are already in memory.
        /// </summary>
        public void Dispose()
        {
        }
    }

    public class SearchResult
    {
        private readonly DirectoryEntry entry;

        internal SearchResult(DirectoryEntry entry, Dictionary<string, object[]> values)
        {
            this.entry = entry;
            Properties = new ResultPropertyCollection(values);
        }

        public ResultPropertyCollection Properties { get; private set; }

        public DirectoryEntry GetDirectoryEntry()
        {
            // Returns the same entry on every call, where the library builds a new DirectoryEntry
            // each time.
            return entry;
        }
    }

    public class ResultPropertyCollection
    {
        private readonly Dictionary<string, object[]> values;

        internal ResultPropertyCollection(Dictionary<string, object[]> values)
        {
            this.values = values;
        }

        /// <summary>The property's values; empty when the result does not hold it.</summary>
        public ResultPropertyValueCollection this[string name]
        {
            get
            {
                object[] found;
                return new ResultPropertyValueCollection(values.TryGetValue(name, out found) ? found : new object[0]);
            }
        }
    }

    public class ResultPropertyValueCollection : ReadOnlyCollectionBase
    {
        internal ResultPropertyValueCollection(object[] values)
        {
            InnerList.AddRange(values);
        }

        public object this[int index]
        {
            get { return InnerList[index]; }
        }
    }
}
