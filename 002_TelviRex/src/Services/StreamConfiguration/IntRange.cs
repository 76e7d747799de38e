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
	[DebuggerStepThrough]
	[XmlType(Namespace = "urn:schemas-dranetia-com:service:StreamConfiguration:1")]
	public class IntRange
	{
        [XmlElement("minValue", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public int minValue { get; set; }

        [XmlElement("maxValue", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public int maxValue { get; set; }

        [XmlElement("default", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public int @default { get; set; }

		[XmlIgnore]
        public bool defaultSpecified { get; set; }

        public override string ToString()
        {
            return this.defaultSpecified ?
                String.Format("default={0};min={1};max={2}", this.@default, this.minValue, this.maxValue) :
                String.Format("min={0};max={1}", this.minValue, this.maxValue);
        }
	}
}
