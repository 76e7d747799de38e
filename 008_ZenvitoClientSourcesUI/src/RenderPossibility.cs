namespace Zenvito.Client.Sources.UI
{
	/// <summary>
	/// This class defines one way that an existing <see cref="RenderPanelItem"/> can be rendered through a <see cref="IRenderExtension"/>.
	/// </summary>
	public class RenderPossibility
	{
		private string _destinationType;
		private string _name;
		private string _description;
		/// <summary>
		/// Tells the caller whether the streams replace, add to, or already match what the panel
		/// shows.
		/// </summary>
		private RenderAction _renderAction;
		private IRenderExtension _renderProvider;

		/// <summary>
		/// Gets or sets the destination type.
		/// </summary>
		public string DestinationType
		{
			get { return _destinationType; }
			set { _destinationType = value; }
		}

		/// <summary>
		/// Gets or sets the possibility name.
		/// </summary>
		public string Name
		{
			get { return _name; }
			set { _name = value; }
		}

		/// <summary>
		/// Gets or sets the possibility description.
		/// </summary>
		public string Description
		{
			get { return _description; }
			set { _description = value; }
		}

		/// <summary>
		/// Gets or sets the action that must take place to complete this render possibility.
		/// </summary>
		public RenderAction RenderAction
		{
			get { return _renderAction; }
			set { _renderAction = value; }
		}

		/// <summary>
		/// Gets or sets the <see cref="IRenderExtension"/> that defines this render possibility.
		/// </summary>
		public IRenderExtension RenderProvider
		{
			get { return _renderProvider; }
			set { _renderProvider = value; }
		}
	}
}
