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
	public class Setting
	{
		public Setting()
		{
		}

		public Setting(string name, object item)
		{
			// set the respective properties
			this.name = name;
			this.Item = item;
		}

        [XmlElement("name", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string name { get; set; }

        [XmlElement("intValue", typeof(int), Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        [XmlElement("stringValue", typeof(string), Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        [XmlElement("resolutionValue", typeof(Resolution), Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        [XmlElement("booleanValue", typeof(bool), Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        [XmlElement("decimalValue", typeof(decimal), Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
		public object Item { get; set; }
	}
}
