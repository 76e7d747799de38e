// ProgressWheel.cs  

#region Using directives

using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

#endregion

namespace Zenvito.Client.UI.Windows
{
	/// <summary>
	/// Windows progress wheel control.
	/// </summary>
	/// <example>
	/// To display a green circle progress wheel preset;
	/// <code>
	///		progressWheel1.SelectedImageSet = ProgressWheel.ImageSet.GreenCircle;
	/// </code>
	/// To display the Zenvito logo progress wheel preset;
	/// <code>
	///		progressWheel1.SelectedImageSet = ProgressWheel.ImageSet.ZenvitoLogo;
	/// </code>
	/// </example>
	[DefaultProperty("Visible")]
	[DefaultEvent("VisibleChanged")]
	public class ProgressWheel : PictureBox, ICustomTypeDescriptor
	{
		#region Enums

		/// <summary>
		/// The image set of the wheel to display.
		/// </summary>
		public enum ImageSet
		{
			/// <summary>
			/// Display a green circle progress wheel.
			/// </summary>
			GreenCircle,
			/// <summary>
			/// Display the Zenvito logo progress wheel.
			/// </summary>
			ZenvitoLogo
		}

		#endregion

		#region Fields

		/// <summary>
		/// Ticks only while the control is visible at run time; disabled in design mode so the
		/// designer shows a still first frame.
		/// </summary>
		private System.Windows.Forms.Timer _timer;
		private IContainer components;
		private ImageList _wheelImages;
		private ImageList _logoImages;
		private ImageList _selectedImages;
		/// <summary>
		/// Next frame to show; reset to zero on every visibility change so each showing starts from
		/// the first frame.
		/// </summary>
		private int _index;
		/// <summary>
		/// Matched against each property's DisplayName, so an entry hides a property only when it
		/// equals that name exactly.
		/// </summary>
		private string[] _hiddenProperties =
			new string[]
				{
					"AccesibilityObject",
					"AccessibleDescription",
					"AccessibleName",
					"AccessibleRole",
					"AllowDrop",
					"BackgroundImage",
					"CausesValidation",
					"ContextMenu",
					"Cursor",
					"DisplayRectangle",
					"Enabled",
					"Image",
					"ImeMode",
					"SizeMode",
					"TabIndex",
					"TabStop",
					"Text"
				};

		#endregion

		#region Constructors

		/// <summary>
		/// Initializes a new instance of the <see cref="ProgressWheel"/> class.
		/// </summary>
		public ProgressWheel()
		{
			// Must run first: the image lists and timer used by SelectedImageSet below are created
			// here.
			InitializeComponent();

			AccessibleRole = AccessibleRole.ProgressBar;
			CausesValidation = false;
			SizeMode = PictureBoxSizeMode.StretchImage;
			SelectedImageSet = ImageSet.GreenCircle;
		}

		#endregion

		#region Public Properties

		/// <summary>
		/// Gets or sets the image set that is displayed with the progresswheel 
		/// is visible.
		/// </summary>
		[Category("Appearance")]
		[Browsable(true)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
		[DefaultValue(ImageSet.GreenCircle)]
		[Description("Gets or sets the image set that is displayed with the progresswheel is visible.")]
		public ImageSet SelectedImageSet
		{
			get
			{
				// Reference comparison, so any list other than the logo list, including null,
				// reads back as GreenCircle.
				if (SelectedImageList == _logoImages)
					return ImageSet.ZenvitoLogo;

				return ImageSet.GreenCircle;
			}
			set
			{
				switch (value)
				{
					case ImageSet.GreenCircle:
						SelectedImageList = _wheelImages;
						break;

					case ImageSet.ZenvitoLogo:
						SelectedImageList = _logoImages;
						break;

					default:
						// Values outside the enum, such as a cast integer, fall back to the wheel
						// images.
						SelectedImageList = _wheelImages;
						break;
				}
			}
		}

		#endregion

		#region Protected Properties

		/// <summary>
		/// Gets or sets the image list that is displayed with the progresswheel.
		/// </summary>
		/// <value> <see cref="ImageList"/> that is currently selected.</value>
		protected ImageList SelectedImageList
		{
			get { return _selectedImages; }
			set
			{
				_selectedImages = value;
				// In the designer the timer is stopped and the first frame is shown so the control
				// is visible on the design surface.
				if (DesignMode)
				{
					_timer.Enabled = false;
					try
					{
						// An empty or image-less list throws ArgumentOutOfRangeException here,
						// which leaves the picture blank.
						Image = SelectedImageList.Images[0];
					}
					catch (ArgumentOutOfRangeException)
					{
						Image = null;
					}
				}
			}
		}

		#endregion

		#region Overrides

		/// <summary>
		/// Releases all resources used by this <see cref="ProgressWheel"/>.
		/// </summary>
		/// <param name="disposing">
		/// <lang cref="true" /> to dispose managed resources, otherwise <lang cref="false" />.
		/// </param>
		protected override void Dispose( bool disposing )
		{
			if( disposing && (components != null) )
			{
				components.Dispose();
			}
			base.Dispose( disposing );
		}

		/// <summary>
		/// Raises the <see cref="Control.VisibleChanged"/> event.
		/// </summary>
		/// <param name="e">An <see cref="EventArgs"/> that contains the event data.</param>
		protected override void OnVisibleChanged( EventArgs e )
		{
			// Restart the animation at frame 0 whenever the control is shown or hidden.
			_index = 0;
			if (DesignMode)
			{
				_timer.Enabled = false;
				try
				{
					Image = SelectedImageList.Images[0];
				}
				catch (ArgumentOutOfRangeException)
				{
					Image = null;
				}
			}
			else
			{
				if (Visible)
				{
					// The timer is on only while visible, so a hidden wheel costs no ticks.
					_timer.Enabled = true;
				}
				else
				{
					_timer.Enabled = false;
				}
			}

			// Base is raised after the timer state is set, so VisibleChanged handlers see the
			// animation already started or stopped.
			base.OnVisibleChanged( e );
		}

		#endregion

		#region Private Methods

		private void _timer_Tick( object sender, EventArgs e )
		{
			// Guards against a derived class setting SelectedImageList to null.
			if (SelectedImageList == null)
				SelectedImageList = _wheelImages;
			
			if (!DesignMode)
			{
				// Wrap the index before use so that switching to a shorter image list
				// mid-animation never indexes past its end; for example the 16-frame wheel at
				// index 12 switched to the 9-frame logo restarts at 0.
				if (_index < 0)
					_index = 0;
				if (_index >= SelectedImageList.Images.Count)
					_index = 0;
				// At an Interval of 125 ms this is 8 frames per second, so the 16 wheel frames
				// take 2 seconds per turn.
				Image = SelectedImageList.Images[_index];
				_index++;
			}
		}

		#endregion

		#region Component Designer generated code

		private void InitializeComponent()
		{
			components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ProgressWheel));
			this._wheelImages = new System.Windows.Forms.ImageList(components);
			this._logoImages = new System.Windows.Forms.ImageList(components);
			this._timer = new System.Windows.Forms.Timer(components);
			((System.ComponentModel.ISupportInitialize)this).BeginInit();
			this.SuspendLayout();
			// 
			// _wheelImages
			// 
			this._wheelImages.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("_wheelImages.ImageStream")));
			this._wheelImages.TransparentColor = System.Drawing.Color.Magenta;
			this._wheelImages.Images.SetKeyName(0, "");
			this._wheelImages.Images.SetKeyName(1, "");
			this._wheelImages.Images.SetKeyName(2, "");
			this._wheelImages.Images.SetKeyName(3, "");
			this._wheelImages.Images.SetKeyName(4, "");
			this._wheelImages.Images.SetKeyName(5, "");
			this._wheelImages.Images.SetKeyName(6, "");
			this._wheelImages.Images.SetKeyName(7, "");
			this._wheelImages.Images.SetKeyName(8, "");
			this._wheelImages.Images.SetKeyName(9, "");
			this._wheelImages.Images.SetKeyName(10, "");
			this._wheelImages.Images.SetKeyName(11, "");
			this._wheelImages.Images.SetKeyName(12, "");
			this._wheelImages.Images.SetKeyName(13, "");
			this._wheelImages.Images.SetKeyName(14, "");
			this._wheelImages.Images.SetKeyName(15, "");
			// 
			// _logoImages
			// 
			this._logoImages.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("_logoImages.ImageStream")));
			this._logoImages.TransparentColor = System.Drawing.Color.Magenta;
			this._logoImages.Images.SetKeyName(0, "");
			this._logoImages.Images.SetKeyName(1, "");
			this._logoImages.Images.SetKeyName(2, "");
			this._logoImages.Images.SetKeyName(3, "");
			this._logoImages.Images.SetKeyName(4, "");
			this._logoImages.Images.SetKeyName(5, "");
			this._logoImages.Images.SetKeyName(6, "");
			this._logoImages.Images.SetKeyName(7, "");
			this._logoImages.Images.SetKeyName(8, "");
			// 
			// _timer
			// 
			this._timer.Interval = 125;
			this._timer.Tick += new System.EventHandler(this._timer_Tick);
			// 
			// ProgressWheel
			// 
			this.Size = new System.Drawing.Size(48, 48);
			this.Visible = false;
			((System.ComponentModel.ISupportInitialize)this).EndInit();
			this.ResumeLayout(false);
		}

		#endregion

		#region ICustomTypeDescriptor Members

		/// <summary>
		/// Gets a type converter for this instance.
		/// </summary>
		/// <returns>A <see cref="TypeConverter"/> for this instance.</returns>
		public TypeConverter GetConverter()
		{
			return TypeDescriptor.GetConverter( this, true );
		}

		/// <summary>
		/// Gets the events for this instance using the specified Attribute
		/// array as a filter.
		/// </summary>
		/// <param name="attributes">An array of attributes used as a filter.</param>
		/// <returns>
		/// An <see cref="EventDescriptor"/> array with the events that match the given attributes for 
		/// this instance.
		/// </returns>
		public EventDescriptorCollection GetEvents( Attribute[] attributes )
		{
			// The true argument skips this custom descriptor, so the call gets the default events
			// and does not recurse back into GetEvents.
			EventDescriptorCollection events =
				TypeDescriptor.GetEvents( this, attributes, true );
			return FilterEvents( events );
		}

		// ICustomTypeDescriptor.GetEvents
		EventDescriptorCollection ICustomTypeDescriptor.GetEvents()
		{
			EventDescriptorCollection events = TypeDescriptor.GetEvents( this, true );
			return FilterEvents( events );
		}

		/// <summary>
		/// Gets the name of the component associated with this 
		/// event-descriptor information.
		/// </summary>
		/// <returns>The name of the component that this event-descriptor information relates to.</returns>
		public string GetComponentName()
		{
			return TypeDescriptor.GetComponentName( this, true );
		}

		/// <summary>
		/// Gets the object that directly depends on this value being edited.
		/// </summary>
		/// <param name="pd">The property whose owner is requested.</param>
		/// <returns>An object  that represents the owner of the specified property.</returns>
		public object GetPropertyOwner( PropertyDescriptor pd )
		{
			// Every property, including inherited ones, is edited directly on this control.
			return this;
		}

		/// <summary>
		/// Gets a collection of custom attributes for this instance.
		/// </summary>
		/// <returns>
		/// An <see cref="AttributeCollection"/> containing the attributes for this object.
		/// </returns>
		public AttributeCollection GetAttributes()
		{
			return TypeDescriptor.GetAttributes( this, true );
		}

		/// <summary>
		/// Gets the properties for this instance of a component using the
		/// attribute array as a filter.
		/// </summary>
		/// <param name="attributes">An array of attributes used as a filter.</param>
		/// <returns>
		/// A <see cref="PropertyDescriptorCollection"/> that represents the filtered
		/// properties for this component instance.
		/// </returns>
		public PropertyDescriptorCollection GetProperties( Attribute[] attributes )
		{
			// The true argument avoids recursing into this descriptor; the result is then filtered
			// by the hidden names.
			PropertyDescriptorCollection properties =
				TypeDescriptor.GetProperties( this, attributes, true );

			return FilterProperties( properties );
		}

		// ICustomTypeDescriptor.GetProperties
		PropertyDescriptorCollection ICustomTypeDescriptor.GetProperties()
		{
			PropertyDescriptorCollection properties =
				TypeDescriptor.GetProperties( this, true );

			return FilterProperties( properties );
		}

		/// <summary>
		/// Gets the type of the editor for this object.
		/// </summary>
		/// <param name="editorBaseType">The base type of the requested editor.</param>
		/// <returns>
		/// An <see cref="Object"/>  that can be cast to the editor type 
		/// representing the editor for this object.
		/// </returns>
		public object GetEditor( Type editorBaseType )
		{
			return TypeDescriptor.GetEditor( this, editorBaseType, true );
		}

		/// <summary>
		/// Gets the default property for this instance.
		/// </summary>
		/// <returns>
		/// A <see cref="PropertyDescriptor"/> that represents the default property 
		/// for this instance.
		/// </returns>
		public PropertyDescriptor GetDefaultProperty()
		{
			return TypeDescriptor.GetDefaultProperty( this, true );
		}

		/// <summary>
		/// Gets the default event for this instance.
		/// </summary>
		/// <returns>
		/// An <see cref="EventDescriptor"/> that represents the default event 
		/// for this instance.
		/// </returns>
		public EventDescriptor GetDefaultEvent()
		{
			return TypeDescriptor.GetDefaultEvent( this, true );
		}

		/// <summary>
		/// Gets the class name of this object, or null if the class name cannot 
		/// be determined.
		/// </summary>
		/// <returns>The class name of this object, or null if the class name cannot.</returns>
		public string GetClassName()
		{
			return TypeDescriptor.GetClassName( this, true );
		}

		#endregion

		#region Private Methods (2)

		private EventDescriptorCollection FilterEvents ( EventDescriptorCollection events )
		{
			EventDescriptorCollection newEvents = new EventDescriptorCollection(new EventDescriptor[0]);

			foreach (EventDescriptor e in events)
			{
				// Only VisibleChanged remains in the designer's event list; every other event is
				// dropped.
				if (e.DisplayName.CompareTo("VisibleChanged") == 0)
				{
					newEvents.Add(e);
				}
			}

			return newEvents;
		}

		private PropertyDescriptorCollection FilterProperties ( PropertyDescriptorCollection properties )
		{
			ArrayList arrHiddenProperties =
				new ArrayList( _hiddenProperties );

			PropertyDescriptorCollection newProperties =
				new PropertyDescriptorCollection( new PropertyDescriptor[0] );

			foreach(PropertyDescriptor p in properties )
			{
				// Hiding is by exact, case-sensitive DisplayName; a name missing from the list
				// stays visible.
				if (!arrHiddenProperties.Contains( p.DisplayName ))
				{
					newProperties.Add( p );
				}
			}

			return newProperties;
		}

		#endregion
	}
}
