// Stand-in for the SharePoint server object model: the enumerations the program uses, with their
// documented names and values.
namespace Microsoft.SharePoint
{
    /// <summary>The type of a field.</summary>
    public enum SPFieldType
    {
        Invalid = 0,
        Integer = 1,
        Text = 2,
        Note = 3,
        DateTime = 4,
        Counter = 5,
        Choice = 6,
        Lookup = 7,
        Boolean = 8,
        Number = 9,
        Currency = 10,
        URL = 11,
        Computed = 12,
        Threading = 13,
        Guid = 14,
        MultiChoice = 15,
        GridChoice = 16,
        Calculated = 17,
        File = 18,
        Attachments = 19,
        User = 20,
        Recurrence = 21,
        CrossProjectLink = 22,
        ModStat = 23,
        Error = 24
    }

    /// <summary>The template a list was made from (only the members the program names).</summary>
    public enum SPListTemplateType
    {
        DocumentLibrary = 101,
        PictureLibrary = 109,
        WebTemplateCatalog = 111,
        WebPartCatalog = 113,
        ListTemplateCatalog = 114
    }
}

namespace Microsoft.SharePoint.Administration
{
    /// <summary>
    /// The state of a virtual server. The program names these ten members; the first three keep
    /// the order of the published enumeration, the rest follow.
    /// </summary>
    public enum SPVirtualServerState
    {
        Ready = 0,
        NeedExtend = 1,
        NeedUpgrade = 2,
        Unsupported = 3,
        Invalid = 4,
        AdministrationRequired = 5,
        ApplicationContentAssociationRequired = 6,
        OwnerDoesNotExist = 7,
        Other = 8,
        Partial = 9
    }
}
