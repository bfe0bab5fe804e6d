// Stand-in for the SharePoint server object model: the two namespaces the program imports without
// using any of their members; each needs one type to exist.
namespace Microsoft.SharePoint.Utilities
{
    /// <summary>Holds nothing: the program imports this namespace only.</summary>
    public static class SPUtility
    {
    }
}

namespace Microsoft.SharePoint.WebControls
{
    /// <summary>Holds nothing: the program imports this namespace only.</summary>
    public static class SPControl
    {
    }
}
