using System;
using System.CodeDom.Compiler;
using System.Xml.Serialization;

namespace QuareTix.PV.Serialization
{
	[Serializable]
	[GeneratedCode("xsd", "2.0.50727.3038")]
	[XmlType(IncludeInSchema=false)]
	public enum ItemChoiceType2
	{
		Abhang,
		Baum,
		BezugsFlaechenObjekt,
		Brandmauer,
		DachGeschoss,
		Gaube,
		Gruppenobjekt,
		Hfgk_XML,
		HorizontLinie,
		Mauer,
		ModulFormation,
		Modulreihe,
		ModulreihenFormation,
		Parabolantenne,
		RandAbst_HuellFL,
		Tracker,
		TrackerGestell,
		VarHaus,
		[XmlEnum("X-Objekt")]
		XObjekt
	}
}
