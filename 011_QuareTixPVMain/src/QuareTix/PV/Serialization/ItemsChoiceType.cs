using System;
using System.CodeDom.Compiler;
using System.Xml.Serialization;

namespace QuareTix.PV.Serialization
{
	[XmlType(IncludeInSchema=false)]
	[Serializable]
	[GeneratedCode("xsd", "2.0.50727.3038")]
	public enum ItemsChoiceType
	{
		Mast,
		Winkelstütze
	}
}
