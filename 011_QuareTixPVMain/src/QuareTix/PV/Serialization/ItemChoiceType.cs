using System;
using System.CodeDom.Compiler;
using System.Xml.Serialization;

namespace QuareTix.PV.Serialization
{
	[Serializable]
	[GeneratedCode("xsd", "2.0.50727.3038")]
	[XmlType(IncludeInSchema=false)]
	public enum ItemChoiceType
	{
		Mauer,
		Schornstein
	}
}
