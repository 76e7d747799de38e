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
	public class StreamID
	{
		public StreamID()
		{
		}

		public StreamID(eStreamType type, int id)
		{
			// set the respective property
			switch (type)
			{
				case eStreamType.Audio:
					this.type = "audio";
					break;
                case eStreamType.Video:
					this.type = "video";
					break;
			}

			// set the id property
			this.id = id;
		}

        [XmlElement("type", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string type { get; set; }

        [XmlElement("id", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public int id { get; set; }
	}
}
