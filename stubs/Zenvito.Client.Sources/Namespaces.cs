// Stand-in for the client SDK: namespaces that the suite's files import but whose types they don't
// call. Each holds one internal marker so that the namespace exists.
namespace Zenvito.Client.Sources.Dvr
{
    internal static class NamespaceMarker { }
}

namespace Zenvito.Common.Utility
{
    internal static class NamespaceMarker { }
}

namespace Zenvito.Common.Utility.Context
{
    internal static class NamespaceMarker { }
}

namespace Zenvito.Client.Sources.Data
{
    internal static class NamespaceMarker { }
}

namespace Zenvito.Client.Sources.Data.CommonChannelDataTransforms
{
    internal static class NamespaceMarker { }
}

namespace Zenvito.Client.Sources.Devices
{
    internal static class NamespaceMarker { }
}

namespace Zenvito.Common.Interfaces
{
    internal static class NamespaceMarker { }
}

namespace Zenvito.Common.Extensions
{
    internal static class NamespaceMarker { }
}

namespace Zenvito.TD.ServiceReferences
{
    internal static class NamespaceMarker { }
}

namespace TD
{
    /// <summary>
    /// Which properties the search setup lists: a property's display priority is 1 or more when it
    /// is listed by default, 0 or less when it is kept out of the setup.
    /// </summary>
    public static class DisplayPriorityHelper
    {
        public static bool GetIsVisibleInSearchSetupByDefault(int priority)
        {
            return priority > 0;
        }
    }
}
