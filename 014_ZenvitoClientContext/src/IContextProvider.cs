/*
 * Supplies nodes for the keys it supports and, on refresh, decides whether a node is dropped.
 */
namespace Zenvito.Client.Context
{
    public interface IContextProvider
    {
        IContextManager Manager { get; set; }
        string[] SupportedKeys { get; }
        bool SupportsKey(string key);
        bool Refresh(IContextNode item);
        IContextNode[] GetContextNodes(IContextNode parent, string key);
    }
}
