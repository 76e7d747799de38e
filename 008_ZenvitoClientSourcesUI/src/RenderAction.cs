namespace Zenvito.Client.Sources.UI
{
    /// <summary>
    /// Specifies the type of action to be performed by the system
    /// while rendering.
    /// </summary>
    public enum RenderAction
    {
        /// <summary>
        /// Indicates that the render process is to be "added" meaning
        /// that no previously rendered streams shall be reused to satisfy
        /// the render request.
        /// </summary>
        Add,

        /// <summary>
        /// Indicates that the render process is to be "replaced" meaning
        /// that no new streams shall be created but that an existing item or items
        /// should be reused to render the streams.
        /// </summary>
        Replace,

        /// <summary>
        /// Allows both an add or a replace to occur (if possible by extension).
        /// </summary>
        AddReplace,

        /// <summary>
        /// Required streams are already being rendering, indicates no action is necessary.
        /// </summary>
        UpToDate
    }
}
