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
