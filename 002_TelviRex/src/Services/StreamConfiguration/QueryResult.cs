using System;
using System.CodeDom.Compiler;
using System.ComponentModel;
using System.Diagnostics;
using System.Xml.Serialization;

namespace TelviRex.Services.StreamConfiguration
{
	[Serializable]
	[GeneratedCode("wsdl", "2.0.50727.312")]
	[DesignerCategory("code")]
	[XmlType(Namespace = "urn:schemas-dranetia-com:service:StreamConfiguration:1")]
	[DebuggerStepThrough]
	public class QueryResult
	{
        [XmlElement("setting", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public Setting[] setting { get; set; }

        [XmlElement("settingOptions", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public SettingOptions[] settingOptions { get; set; }

		public object FindSettingOption(string name)
		{
			// default to null
			object result = null;

			// did we get a list of setting options?
			if (this.settingOptions != null)
			{
				// iterate through the list
				foreach (SettingOptions settingOption in this.settingOptions)
				{
					// do the names match?
					if (settingOption.name == name)
					{
						// found a match
						result = settingOption.Item;
						break;
					}
				}
			}

			// return the result
			return result;
		}

		public object FindSetting(string name)
		{
			// default to null
			object result = null;

			// did we get a list of settings?
			if (this.setting != null)
			{
				// iterate through the list
				foreach (Setting setting in this.setting)
				{
					// does the name match?
					if (setting.name == name)
					{
						// found a match
						result = setting.Item;
						break;
					}
				}
			}

			return result;
		}

		private bool IsEncodingValid(string encoding)
		{
			return (encoding == "JPEG" || encoding == "MPEG4" || encoding == "H264") ?
				true :
				false;
		}

		public override string ToString()
		{
            var encoding = (string)this.FindSetting("encoding");

			if (IsEncodingValid(encoding) == true)
			{
				var framerate = (decimal)this.FindSetting("framerate");
				var resolution = this.FindSetting("resolution") as Resolution;

				var mainString = String.Format("{0}; {1}; {2} fps", encoding, resolution, framerate);
				var subString = String.Empty;

				if (encoding == "JPEG")
				{
					var quality = this.FindSetting("quality");
					if (quality == null)
					{
						// not supported for jpeg; try for bitrate
						quality = this.FindSetting("bitrate");
					}

					subString = String.Format("quality = {0}", (int)quality);
				}
				else if (encoding == "MPEG4" || encoding == "H264")
				{
					var bitrate = (int?)this.FindSetting("bitrate");
					var gop = (int?)this.FindSetting("gop");
					var dscp = (int?)this.FindSetting("dscp");

					subString = String.Format("{0} bps; gop = {1}; dscp = {2}", bitrate, gop, dscp);
				}

				return String.Format("{0}; {1}", mainString, subString);
			}

			return String.Empty;
		}
	}
}
