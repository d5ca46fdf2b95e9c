// Stand-in for the SharePoint server object model, namespace Microsoft.SharePoint.Workflow:
// workflow templates, associations, running workflows and their tasks, read from the farm
// description file (see Farm.cs). Only what the project's parts call.
using System;
using System.Linq;
using System.Xml.Linq;

namespace Microsoft.SharePoint.Workflow
{
    public class SPWorkflowTemplate : FarmObject
    {
        public Guid Id => Get<Guid>();
        public string Name => S();
        public string Description => S();
    }
    public class SPWorkflowTemplateCollection : FarmCollection<SPWorkflowTemplate> { }

    /// <summary>A WorkflowAssociation element of a list; BaseTemplate names a farm WorkflowTemplate.</summary>
    public class SPWorkflowAssociation : FarmObject
    {
        public string Name => S();
        public string Description => S();
        public DateTime Created => Get<DateTime>();
        public DateTime Modified => Get<DateTime>();
        public string HistoryListTitle => S();
        public string TaskListTitle => S();
        public bool AllowManual => Get<bool>();
        public bool AutoStartChange => Get<bool>();
        public bool AutoStartCreate => Get<bool>();
        public SPBasePermissions PermissionsManual => Get<SPBasePermissions>();
        public SPWorkflowTemplate BaseTemplate => Ref<SPWorkflowTemplate>(FarmFile.Root, "WorkflowTemplate", A("BaseTemplate"));
    }
    public class SPWorkflowAssociationCollection : FarmCollection<SPWorkflowAssociation> { }

    /// <summary>A Workflow element of a list item; ParentAssociation names the list's association, Task children are its tasks.</summary>
    public class SPWorkflow : FarmObject
    {
        public DateTime Created => Get<DateTime>();
        public DateTime Modified => Get<DateTime>();
        public bool IsCompleted => Get<bool>();
        public SPUser AuthorUser => UserRef("AuthorUser");
        public SPWorkflowAssociation ParentAssociation => Ref<SPWorkflowAssociation>(X.Ancestors("List").FirstOrDefault(), "WorkflowAssociation", A("ParentAssociation"));
        public SPWorkflowTaskCollection Tasks => Many<SPWorkflowTaskCollection>(X.Elements("Task"));
    }
    public class SPWorkflowCollection : FarmCollection<SPWorkflow> { }

    public class SPWorkflowTask : SPListItem { }
    public class SPWorkflowTaskCollection : FarmCollection<SPWorkflowTask> { }

    /// <summary>Counts, over the site, the associations made from a template and the workflows they started.</summary>
    public class SPWorkflowManager
    {
        static bool From(XElement a, SPWorkflowTemplate t) => string.Equals((string)a.Attribute("BaseTemplate"), t.Name, StringComparison.OrdinalIgnoreCase) || (string)a.Attribute("BaseTemplate") == t.Id.ToString();
        public int CountWorkflowAssociations(SPWorkflowTemplate template, SPSite site) => site.X.Descendants("WorkflowAssociation").Count(a => From(a, template));
        public int CountWorkflows(SPWorkflowTemplate template, SPSite site) =>
            site.X.Descendants("Workflow").Count(w => w.Ancestors("List").First().Elements("WorkflowAssociation").Any(a => From(a, template) && FarmObject.Matches(a, (string)w.Attribute("ParentAssociation"))));
    }

    public enum SPWorkflowStatus { NotStarted, FailedOnStart, InProgress, ErrorOccurred, StoppedByUser, Completed, FailedOnStartRetrying, ErrorOccurredRetrying }
}
