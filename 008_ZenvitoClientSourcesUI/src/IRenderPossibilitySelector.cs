using System.Collections.Generic;

namespace Zenvito.Client.Sources.UI
{
    /// <summary>
    /// Interface for a class that selects a render possibility based on
    /// custom user defined rules.
    /// </summary>
    public interface IRenderPossibilitySelector
    {
        /// <summary>
        /// Gets the render possibility that should be executed.
        /// </summary>
        /// <param name="possibilities">The possibilities currently available.</param>
        /// <returns>The render possibility that should be executed.</returns>
        RenderPossibility GetRenderPossibility(IEnumerable<RenderPossibility> possibilities);
    }
}
