using System;
using System.Collections.Generic;

namespace Zenvito.Client.Sources.UI
{
	/// <summary>
	/// Provides an implementation <see cref="IRenderExtension"/> that supports
	/// rendering of video.
	/// </summary>
	public class VideoRenderExtension : IRenderExtension
	{
		#region Members

		/// <summary>
		/// Any destination type assignable to a Windows Forms Control is reduced to this name, so
		/// only the control and placeholder destinations are ever produced.
		/// </summary>
		private const string CONTROL_TYPE = "System.Windows.Forms.Control";
		private static readonly string PLACEHOLDER_TYPE = typeof(PlaceHolderRenderPanel).FullName;

		#endregion Members

		#region Public Properties

		private bool _renderAudio = true;
		/// <summary>
		/// Gets or sets whether audio streams will be rendered.
		/// </summary>
		public bool RenderAudio
		{
			get { return _renderAudio; }
			set { _renderAudio = value; }
		}

		#endregion Public Properties

		#region IRenderExtension Methods

		/// <summary>
		/// Gets all possible ways to render this stream collection.
		/// </summary>
		/// <param name="newStreams"></param>
		/// <returns>null if no <see cref="RenderPossibility"/> was found.</returns>
		public RenderPossibility[] GetRenderPossibilities(RenderPanelItem existingItem, StreamCollection newStreams, string destinationType)
		{
			List<RenderPossibility> possibilities = new List<RenderPossibility>();

			if (!string.IsNullOrEmpty(destinationType) && !string.Equals(destinationType, CONTROL_TYPE) && !string.Equals(destinationType, PLACEHOLDER_TYPE))
			{
				// The lookup ignores case and returns null rather than throwing for an unknown
				// type.
				Type t = Type.GetType(destinationType, false, true);
				if (t == null)
					return null;

				if (!typeof(System.Windows.Forms.Control).IsAssignableFrom(t))
					return null;

				destinationType = CONTROL_TYPE;
			}

			// With no destination given, a placeholder is used when any new stream is a
			// placeholder; otherwise a control.
			if (destinationType == null)
			{
				//default to control...
				destinationType = CONTROL_TYPE;
				//if there is any stream that is placeholder we need a placeholder...
				foreach (IStream stream in newStreams)
				{
					if (stream is Persistence.StreamPlaceHolder)
					{
						destinationType = PLACEHOLDER_TYPE;
						break;
					}
				}
			}

			// we need to check if the existing identity is cover our streams,
			if (newStreams.Equals(existingItem.Streams) && (existingItem.RenderDestination is System.Windows.Forms.Control && !(existingItem.RenderDestination is System.Windows.Forms.UserControl)))
			{
				possibilities.Add(CreateRenderPossibility(RenderAction.UpToDate, destinationType));
				return possibilities.ToArray();
			}
			//only one possible case, ignore the rest even if one slides in...
			if (newStreams.Equals(existingItem.Streams) && existingItem.RenderDestination is PlaceHolderRenderPanel)
			{
				possibilities.Add(CreateRenderPossibility(RenderAction.UpToDate, destinationType));
				return possibilities.ToArray();
			}

			#region Video Stream

			// A single video stream offers AddReplace only over a panel holding just camera audio,
			// and Replace always. A single camera audio stream offers Add only over a panel with
			// one camera stream.
			if (newStreams.Count == 1)
			{
				if (newStreams[0].Type == StreamType.Video)
				{
					//If current one does not a video stream, we can append to it
					if (existingItem.Streams.Count == 1 && existingItem.Streams[0].Type == StreamType.CameraAudio)
						possibilities.Add(CreateRenderPossibility(RenderAction.AddReplace, destinationType));
					possibilities.Add(CreateRenderPossibility(RenderAction.Replace, destinationType));
				}
				//if the new stream is audio add it to the current one...
				else if (newStreams[0].Type == StreamType.CameraAudio && existingItem.Streams.Count == 1 && existingItem.Streams.Cameras.Count == 1)
				{
					possibilities.Add(CreateRenderPossibility(RenderAction.Add, destinationType));
				}
			}

			#endregion Video Stream

			#region Video and Audio Stream

			// Two streams offer Replace only when one is video and another is audio; any other
			// pair gives an empty result.
			if (newStreams.Count == 2)
			{
				// the possibilities are a video stream and an audio stream from the same camera or a new video and audio stream
				bool v = false, ac = false, a = false;
				foreach (IStream s in newStreams)
				{
					if (s.Type == StreamType.Video)
					{
						v = true;
					}
					else if (s.Type == StreamType.CameraAudio)
					{
						ac = true;
					}
					else if (s.Type == StreamType.Audio)
					{
						a = true;
					}
				}
				if (v)
				{
					if (ac || a)
					{
						possibilities.Add(CreateRenderPossibility(RenderAction.Replace, destinationType));
						return possibilities.ToArray();
					}
				}
			}

			#endregion Video and Audio Stream

			return possibilities.ToArray();
		}

		/// <summary>
		/// Creates a <see cref="RenderPossibility"/> from some params.
		/// </summary>
		/// <param name="action"></param>
		/// <param name="destination"></param>
		/// <returns></returns>
		private RenderPossibility CreateRenderPossibility(RenderAction action, string destination)
		{
			return new RenderPossibility
			{
				RenderAction = action,
				RenderProvider = this,
				DestinationType = destination,
				Name = Properties.Resources.VideoRenderExtension_Name,
				Description = Properties.Resources.VideoRenderExtension_Description
			};
		}

		/// <summary>
		/// Create a new render destination. 
		/// </summary>
		/// <returns>null if this <see cref="IRenderExtension"/> does not support this kind of destination.</returns>
		public object CreateDestination(string destinationType)
		{
			if (string.Equals(destinationType, CONTROL_TYPE))
			{
				System.Windows.Forms.Control c = new System.Windows.Forms.Control();
				// Reading Handle forces the native window to be created before the control is
				// passed to the renderer.
				IntPtr h = c.Handle;
				return c;
			}
			if (string.Equals(destinationType, PLACEHOLDER_TYPE))
			{
				return new PlaceHolderRenderPanel();
			}

			return null;
		}

		/// <summary>
		/// Renders a range of <see cref="RenderPanelItem"/> using this <see cref="IRenderExtension"/>.
		/// </summary>
		public void RenderRange(RenderPanelItem[] items)
		{
			StreamCollection streams = new StreamCollection();
			List<RenderParameter> renderParams = new List<RenderParameter>();
			//take the streams from the items and put it in a list of streams that need render
			foreach (RenderPanelItem item in items)
			{
				if (ReferenceEquals(item.RenderExtension, this) && item.RenderDestination is System.Windows.Forms.Control)
				{

					StreamRenderInfoCollection sric = item.StreamRenderInfos;
					foreach (IStream stream in item.Streams)
					{
						//validate it is not currently rendered
						if (!sric.ExistsStream(stream))
						{
							//validate that audio rendering is enabled
							var validateForStream = !this.RenderAudio && stream.Type == StreamType.Audio;

							if (validateForStream)
								continue;

							streams.Add(stream);

							KeyValuePair<string, object> pan = new KeyValuePair<string, object>("CONTEXT_PAN", item.Pan);
							KeyValuePair<string, object> tilt = new KeyValuePair<string, object>("CONTEXT_TILT", item.Tilt);
							KeyValuePair<string, object> zoom = new KeyValuePair<string, object>("CONTEXT_ZOOM", item.Zoom);
							KeyValuePair<string, object> useptz = new KeyValuePair<string, object>("CONTEXT_USEPTZ", item.ValidPtz);
							KeyValuePair<string, object> uniqueIdentifier = new KeyValuePair<string, object>("CONTEXT_UNIQUEIDENTIFIER", item.UniqueId);
							renderParams.Add(new RenderParameter(item.RenderDestination, pan, tilt, zoom, useptz, uniqueIdentifier));
						}
					}
				}
				else if (item.RenderDestination is PlaceHolderRenderPanel)
				{
					PlaceHolderRenderPanel phrp = item.RenderDestination as PlaceHolderRenderPanel;
					phrp.SetStreams(item.Streams);
					foreach (IStream stream in item.Streams)
					{
						//validate it is not currently rendered
						if (!item.StreamRenderInfos.ExistsStream(stream))
						{
							streams.Add(stream);
							renderParams.Add(new RenderParameter(item.RenderDestination));
						}
					}
				}
			}
			//parameterize the streams to be rendered
			streams.RenderProgress += new RenderProgressEventHandler(streams_RenderProgress);
			try
			{
				streams.RenderRange(renderParams);
			}
			catch (RenderRangeException ex)
			{
				//Rendering an audio channel that is already rendered in another item still succeeds,
				//but the renderer reports it as a failure; that specific failure is ignored.
				if (ex.Failures[0].Message.ToString() != "This audio channel can only be rendered once at a time.")
				{
					throw ex;
				}
			}

			streams.RenderProgress -= new RenderProgressEventHandler(streams_RenderProgress);

			//assign the rendered streams to their respective item...
			foreach (RenderPanelItem item in items)
			{
				// After rendering, a panel takes the aspect ratio of its first camera stream.
				if (item.StreamRenderInfos.Count > 0)
				{
					foreach (IStream stream in item.Streams)
					{
						if (stream is ICamera)
						{
							item.AspectRatio = (stream as ICamera).AspectRatio;
							break;
						}
					}
				}
			}
		}

		void streams_RenderProgress(object sender, RenderProgressEventArgs e)
		{
			OnRenderProgress(e);
		}

		/// <summary>
		/// UnRenders a range of <see cref="RenderPanelItem"/> using this <see cref="IRenderExtension"/>.
		/// </summary>
		public void UnrenderRange(RenderPanelItem[] items)
		{
			// Collects render infos only from panels rendered by this extension and unrenders them
			// in one call.
			StreamRenderInfoCollection sricToUnrender = new StreamRenderInfoCollection();

			foreach (RenderPanelItem item in items)
			{
				//match renderers
				if (ReferenceEquals(item.RenderExtension, this))
				{
					sricToUnrender.AddRange(item.StreamRenderInfos);
				}
			}

			//unrender
			sricToUnrender.UnrenderRange(items);
		}
		#endregion IRenderExtension Methods

		#region Background Render

		public bool SupportsBackgroundRendering
		{
			get { return true; }
		}

		public event RenderProgressEventHandler RenderProgress;

		private void OnRenderProgress(RenderProgressEventArgs e)
		{
			if (RenderProgress != null)
			{
				RenderProgress(this, e);
			}
		}

		#endregion
	}
}
