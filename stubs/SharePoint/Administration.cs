// Stand-in for the SharePoint server object model, namespace Microsoft.SharePoint.Administration:
// farm, servers, web service, web applications, content databases, quotas, feature definitions and
// timer jobs, read from the farm description file (see Farm.cs). Only what the project's parts call.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Collections.Specialized;
using System.Globalization;
using System.Linq;
using System.Xml.Linq;

namespace Microsoft.SharePoint.Administration
{
    /// <summary>The farm: the root element of the farm file.</summary>
    public class SPFarm : FarmObject
    {
        public static SPFarm Local => Wrap<SPFarm>(FarmFile.Root);
        public string Name => S();
        public SPServerCollection Servers => Many<SPServerCollection>(X.Elements("Server"));
        public SPFeatureDefinitionCollection FeatureDefinitions => Many<SPFeatureDefinitionCollection>(X.Elements("FeatureDefinition"));
    }

    public class SPServer : FarmObject
    {
        public string Name => S();
        public SPServerRole Role => Get<SPServerRole>();
    }
    public class SPServerCollection : FarmCollection<SPServer> { }
    public enum SPServerRole { Invalid, WebFrontEnd, Application, SingleServer }

    /// <summary>The content service (web applications that are not Central Administration) or the administration service.</summary>
    public class SPWebService : FarmObject
    {
        bool _admin;
        public SPWebService() { X = FarmFile.Root; }
        public static SPWebService ContentService => new SPWebService();
        public static SPWebService AdministrationService => new SPWebService { _admin = true };
        public SPWebApplicationCollection WebApplications => Many<SPWebApplicationCollection>(X.Elements("WebApplication").Where(w => ((string)w.Attribute("IsAdministrationWebApplication") == "true") == _admin));
        public SPQuotaTemplateCollection QuotaTemplates => Many<SPQuotaTemplateCollection>(X.Elements("QuotaTemplate"));
        public SPUsageSettings UsageSettings => Inherited<SPUsageSettings>("UsageSettings");
    }

    public class SPWebApplication : FarmObject
    {
        /// <summary>The web application whose URL (any zone) holds the URI; null when the farm has none.</summary>
        public static SPWebApplication Lookup(Uri requestUri) =>
            Wrap<SPWebApplication>(FarmFile.Root.Elements("WebApplication").FirstOrDefault(w => w.Attributes().Any(a => a.Value.Contains("://") && FarmFile.Under(requestUri.AbsoluteUri, a.Value))));
        public Uri GetResponseUri(SPUrlZone zone)
        {
            var url = zone == SPUrlZone.Default ? A("Url") : A(zone.ToString());
            return url == null ? null : new Uri(url);
        }
        public string Name => S();
        public SPObjectStatus Status => Get<SPObjectStatus>();
        public long Version => Get<long>();
        public bool IsAdministrationWebApplication => Get<bool>();
        public SPSiteCollection Sites => Many<SPSiteCollection>(X.Elements("Site"));
        public SPContentDatabaseCollection ContentDatabases => Many<SPContentDatabaseCollection>(X.Elements("ContentDatabase"));
        public SPFeatureCollection Features => Many<SPFeatureCollection>(X.Elements("Feature"));
        public SPJobDefinitionCollection JobDefinitions => Many<SPJobDefinitionCollection>(X.Elements("JobDefinition"));
        /// <summary>
        /// Each read builds a new dictionary from the IisSettings child elements, keyed by their
        /// Zone attribute (Default when absent), so changes to it are not kept, unlike SharePoint,
        /// where the dictionary is the web application's own.
        /// </summary>
        public Dictionary<SPUrlZone, SPIisSettings> IisSettings => X.Elements("IisSettings").ToDictionary(e => (SPUrlZone)Convert((string)e.Attribute("Zone") ?? "Default", typeof(SPUrlZone)), Wrap<SPIisSettings>);
        public SPApplicationPool ApplicationPool => Inherited<SPApplicationPool>("ApplicationPool");
        public SPDataRetrievalProvider DataRetrievalProvider => Inherited<SPDataRetrievalProvider>("DataRetrievalProvider");
        public SPFormDigestSettings FormDigestSettings => Inherited<SPFormDigestSettings>("FormDigestSettings");
        public SPOutboundMailServiceInstance OutboundMailServiceInstance => Inherited<SPOutboundMailServiceInstance>("OutboundMailServiceInstance");
        /// <summary>The BlockedFileExtensions attribute, extensions separated by semicolons.</summary>
        public Collection<string> BlockedFileExtensions => new Collection<string>(S().Split(new[] { ';' }, StringSplitOptions.RemoveEmptyEntries).ToList());
        public string DefaultQuotaTemplate => S();
        public string OutboundMailReplyToAddress => S();
        public string OutboundMailSenderAddress => S();
        public short DefaultTimeZone => Get<short>();
        public int AlertsMaximum => Get<int>();
        public int MaximumFileSize => Get<int>();
        public int RecycleBinRetentionPeriod => Get<int>();
        public int SecondStageRecycleBinQuota => Get<int>();
        public int UnusedSiteNotificationsBeforeDeletion => Get<int>();
        public TimeSpan ChangeLogRetentionPeriod => Get<TimeSpan>();
        public TimeSpan UnusedSiteNotificationPeriod => Get<TimeSpan>();
        public SPBasePermissions RightsMask => Get<SPBasePermissions>();
        public bool AlertsEnabled => Get<bool>();
        public bool AlertsLimited => Get<bool>();
        public bool AllowAccessToWebPartCatalog => Get<bool>();
        public bool AllowPartToPartCommunication => Get<bool>();
        public bool AutomaticallyDeleteUnusedSiteCollections => Get<bool>();
        public bool ChangeLogExpirationEnabled => Get<bool>();
        public bool EventHandlersEnabled => Get<bool>();
        public bool InheritDataRetrievalSettings => Get<bool>();
        public bool MetaWeblogAuthenticationEnabled => Get<bool>();
        public bool MetaWeblogEnabled => Get<bool>();
        public bool PresenceEnabled => Get<bool>();
        public bool RecycleBinCleanupEnabled => Get<bool>();
        public bool RecycleBinEnabled => Get<bool>();
        public bool RequireContactForSelfServiceSiteCreation => Get<bool>();
        public bool SelfServiceSiteCreationEnabled => Get<bool>();
        public bool SendLoginCredentialsByEmail => Get<bool>();
        public bool SendUnusedSiteCollectionNotifications => Get<bool>();
        public bool SyndicationEnabled => Get<bool>();
    }

    /// <summary>Central Administration: the web application marked IsAdministrationWebApplication="true".</summary>
    public class SPAdministrationWebApplication : SPWebApplication
    {
        public static SPAdministrationWebApplication Local =>
            Wrap<SPAdministrationWebApplication>(FarmFile.Root.Elements("WebApplication").FirstOrDefault(w => (string)w.Attribute("IsAdministrationWebApplication") == "true"));
    }

    public class SPWebApplicationCollection : FarmCollection<SPWebApplication> { }
    public class SPSiteCollection : FarmCollection<SPSite> { }

    public class SPDatabase : FarmObject
    {
        public string Name => S();
        public string DatabaseConnectionString => S();
        public SPObjectStatus Status => Get<SPObjectStatus>();
        public SPServer Server => Ref<SPServer>(FarmFile.Root, "Server", A("Server"));
        public ulong DiskSizeRequired => Get<ulong>();
    }
    public class SPContentDatabase : SPDatabase
    {
        public int CurrentSiteCount => X.Parent.Elements("Site").Count(s => (string)s.Attribute("ContentDatabase") == Name);
        public int MaximumSiteCount => Get<int>();
        public int WarningSiteCount => Get<int>();
    }
    public class SPContentDatabaseCollection : FarmCollection<SPContentDatabase> { }

    public class SPIisSettings : FarmObject
    {
        public bool AllowAnonymous => Get<bool>();
        public bool DisableKerberos => Get<bool>();
        public int PreferredInstanceId => Get<int>();
        public System.Web.Configuration.AuthenticationMode AuthenticationMode => Get<System.Web.Configuration.AuthenticationMode>();
    }

    public class SPApplicationPool : FarmObject
    {
        public string Name => S();
        public string Username => S();
        public int CurrentIdentityType => Get<int>();
        public SPObjectStatus Status => Get<SPObjectStatus>();
    }

    public class SPDataRetrievalProvider : FarmObject
    {
        public bool Enabled => Get<bool>();
        public bool UpdateAllowed => Get<bool>();
        public int MaximumResponseSize => Get<int>();
        public int RequestTimeout => Get<int>();
        /// <summary>The OleDbProviders attribute, names separated by semicolons.</summary>
        public StringCollection OleDbProviders { get { var c = new StringCollection(); c.AddRange(S().Split(new[] { ';' }, StringSplitOptions.RemoveEmptyEntries)); return c; } }
    }

    public class SPFormDigestSettings : FarmObject
    {
        public bool Enabled => Get<bool>();
        public bool Expires => Get<bool>();
        public TimeSpan Timeout => Get<TimeSpan>();
    }

    public class SPOutboundMailServiceInstance : FarmObject
    {
        public SPServer Server => Ref<SPServer>(FarmFile.Root, "Server", A("Server"));
    }

    public class SPQuota : FarmObject
    {
        public ushort QuotaID => Get<ushort>();
        public long StorageMaximumLevel => Get<long>();
        public long StorageWarningLevel => Get<long>();
    }
    public class SPQuotaTemplate : SPQuota { public string Name => S(); }
    public class SPQuotaTemplateCollection : FarmCollection<SPQuotaTemplate> { }

    public class SPUsageSettings : FarmObject
    {
        public bool LoggingEnabled => Get<bool>();
        public bool UsageProcessingEnabled => Get<bool>();
    }

    public class SPFeatureDefinition : FarmObject
    {
        public Guid Id => Get<Guid>();
        public string DisplayName => S();
        public bool Hidden => Get<bool>();
        public SPFarm Farm => SPFarm.Local;
        /// <summary>
        /// The culture argument is ignored and the Title attribute comes back as it is, whereas
        /// SharePoint returns the title localized for that culture; GetDescription on the next line
        /// ignores its culture in the same way.
        /// </summary>
        public string GetTitle(CultureInfo culture) => S("Title");
        public string GetDescription(CultureInfo culture) => S("Description");
        public SPFeatureDependencyCollection ActivationDependencies => Many<SPFeatureDependencyCollection>(X.Elements("FeatureDependency"));
    }
    public class SPFeatureDefinitionCollection : FarmCollection<SPFeatureDefinition> { }

    public class SPJobDefinition : FarmObject
    {
        public Guid Id => Get<Guid>();
        public string Name => S();
        public DateTime LastRunTime => Get<DateTime>();
    }
    public class SPJobDefinitionCollection : FarmCollection<SPJobDefinition> { }

    public enum SPUrlZone { Default, Intranet, Internet, Custom, Extranet }
    public enum SPObjectStatus { Online, Disabled, Offline, Unprovisioning, Provisioning, Upgrading }
}
