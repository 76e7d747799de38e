namespace TelviRex.Services.PositioningControl {
    using System.Xml.Serialization;

    /// <summary>A motion or position: rotation (pan x, tilt y, roll z) and translation.</summary>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.312")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:schemas-dranetia-com:service:PositioningControl:1")]
    public partial class Velocity {

        [XmlElement(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public Xyz rotation;

        [XmlElement(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public Xyz translation;
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.312")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:schemas-dranetia-com:service:PositioningControl:1")]
    public partial class Xyz {

        [XmlElement(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public int x;

        [XmlIgnore()]
        public bool xSpecified;

        [XmlElement(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public int y;

        [XmlIgnore()]
        public bool ySpecified;

        [XmlElement(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public int z;

        [XmlIgnore()]
        public bool zSpecified;
    }

    /// <summary>The limits of the velocity: the rotation ranges.</summary>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.312")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:schemas-dranetia-com:service:PositioningControl:1")]
    public partial class VelocityLimits {

        [XmlElement(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public AxisLimits rotation;
    }

    /// <summary>The range of each axis; an axis the device does not report is not specified.</summary>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.312")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:schemas-dranetia-com:service:PositioningControl:1")]
    public partial class AxisLimits {

        [XmlElement(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public int? xMin;

        [XmlElement(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public int? xMax;

        [XmlIgnore()]
        public bool xMaxSpecified;

        [XmlElement(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public int? yMin;

        [XmlElement(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public int? yMax;

        [XmlIgnore()]
        public bool yMaxSpecified;
    }
}
