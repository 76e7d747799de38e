// Namespaces that files import and whose types they don't call; each holds one internal marker.
namespace TelviRex.Video
{
    internal static class NamespaceMarker { }
}

namespace TelviRex.Services.FileSystemQuery
{
    internal static class NamespaceMarker { }
}

namespace TelviRex.Services.RTSPEndpoint
{
    internal static class NamespaceMarker { }
}
