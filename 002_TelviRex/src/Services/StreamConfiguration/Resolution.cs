using System;
using System.CodeDom.Compiler;
using System.ComponentModel;
using System.Diagnostics;
using System.Xml.Serialization;

namespace TelviRex.Services.StreamConfiguration
{
	[Serializable]
	[XmlType(Namespace = "urn:schemas-dranetia-com:service:StreamConfiguration:1")]
	[DesignerCategory("code")]
	[DebuggerStepThrough]
	[GeneratedCode("wsdl", "2.0.50727.312")]
	public class Resolution
	{
		// need parameterless constructor for serializer
		public Resolution()
		{
			this.width = 0;
			this.height = 0;
		}

		public Resolution(int width, int height)
		{
			this.width = width;
			this.height = height;
		}

        [XmlElement("width", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public int width { get; set; }

        [XmlElement("height", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public int height { get; set; }

		// override the built-in string representation
		public override string ToString()
		{
			return (this.width == 0 && this.height == 0) ?
				"Empty" :
				String.Format("{0}x{1}", this.width, this.height);
		}
	}
}
