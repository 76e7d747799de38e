/*
 * Arranges WPF children into the rectangles that LayoutHelper.GetLayoutFormatBounds returns for
 * the Layout value, filling rectangles in child order. The static constructor registers Layout
 * with AffectsArrange, so a new value re-runs ArrangeOverride. It also attaches a change callback
 * that raises PreviewLayoutChanged (tunneling) and then LayoutChanged (bubbling), unless the
 * preview is marked handled. Children beyond the available rectangles are arranged with zero size.
 */
using System;
using System.Drawing;
using System.Windows;
using System.Windows.Controls;
using Size = System.Windows.Size;

namespace Zenvito.Client.Sources.UI
{
    class LayoutPanel : Panel
    {
        static LayoutPanel()
        {
            // The default is Layout_1x1; AffectsArrange invalidates arrange on every change, and
            // Layout_Changed raises the routed events.
            LayoutProperty = DependencyProperty.Register("Layout", typeof(LayoutFormat), typeof(LayoutPanel),
                new FrameworkPropertyMetadata(LayoutFormat.Layout_1x1,
                FrameworkPropertyMetadataOptions.AffectsArrange, Layout_Changed));
            LayoutChangedEvent = EventManager.RegisterRoutedEvent("LayoutChanged", RoutingStrategy.Bubble, typeof(RoutedEventHandler), typeof(LayoutPanel));
            // Registered as tunneling so it reaches handlers before the bubbling LayoutChanged is
            // raised.
            PreviewLayoutChangedEvent = EventManager.RegisterRoutedEvent("PreviewLayoutChanged", RoutingStrategy.Tunnel, typeof(RoutedEventHandler), typeof(LayoutPanel));
        }

        public static readonly DependencyProperty LayoutProperty;
        public event RoutedEventHandler LayoutChanged { add { AddHandler(LayoutChangedEvent, value); } remove { RemoveHandler(LayoutChangedEvent, value); } }
        public static readonly RoutedEvent LayoutChangedEvent;
        public event RoutedEventHandler PreviewLayoutChanged { add { AddHandler(PreviewLayoutChangedEvent, value); } remove { RemoveHandler(PreviewLayoutChangedEvent, value); } }
        public static readonly RoutedEvent PreviewLayoutChangedEvent;

        #region CLR Properties

        /// <summary>
        /// Gets or sets the layout format used to position children in this LayoutPanel.
        /// </summary>
        public LayoutFormat Layout
        { get { return (LayoutFormat)GetValue(LayoutProperty); } set { SetValue(LayoutProperty, value); } }

        #endregion

        #region Arrange

        /// <summary>
        /// Invoked during the arrange layout pass.
        /// </summary>
        /// <param name="finalSize">The panel's final render size.</param>
        /// <returns>The calculated render size, based on the layout format.</returns>
        protected override Size ArrangeOverride(Size finalSize)
        {
            // get the layout format bounds and loop through child controls
            RectangleF bounds = new RectangleF(0, 0, (float)finalSize.Width, (float)finalSize.Height);
            // Children take rectangles by index and Count caps the loop at the shorter list, so
            // with 4 rectangles and 6 children the first 4 are placed and the last 2 go to the
            // second loop.
            RectangleF[] layoutBounds = LayoutHelper.GetLayoutFormatBounds(Layout, bounds);
            int Count = Math.Min(layoutBounds.Length, InternalChildren.Count);

            for (int i = 0; i < Count; i++)
            {
                // measure & arrange child control
                InternalChildren[i].Measure(new Size(layoutBounds[i].Width, layoutBounds[i].Height));
                // Each child is measured against its slot size just before arranging, so its
                // desired size reflects the slot it receives.
                InternalChildren[i].Arrange(new System.Windows.Rect(layoutBounds[i].X, layoutBounds[i].Y, layoutBounds[i].Width, layoutBounds[i].Height));
            }

            // handle possible extra child controls
            for (int i = Count; i < InternalChildren.Count; i++)
            {
                // measure & arrange child control
                InternalChildren[i].Measure(new Size(0, 0));
                // Extra children get a zero-size rectangle at the panel's bottom-right corner, so
                // they take no space.
                InternalChildren[i].Arrange(new System.Windows.Rect(finalSize.Width, finalSize.Height, 0, 0));
            }

            // The panel always reports the full final size it was given.
            return finalSize;
        }

        #endregion

        #region Event Handlers

        static void Layout_Changed(DependencyObject o, DependencyPropertyChangedEventArgs e)
        {
            // Only a UIElement can raise routed events, so other objects are ignored.
            if (o is UIElement element)
            {
                RoutedEventArgs args = new RoutedEventArgs(PreviewLayoutChangedEvent, element);
                element.RaiseEvent(args);
                // A preview handler that sets Handled stops the bubbling LayoutChanged from being
                // raised.
                if (!args.Handled)
                {
                    // The same args object is reused with its RoutedEvent switched; Handled is
                    // still false at this point.
                    args.RoutedEvent = LayoutChangedEvent; element.RaiseEvent(args);
                }
            }
        }

        #endregion
    }
}
