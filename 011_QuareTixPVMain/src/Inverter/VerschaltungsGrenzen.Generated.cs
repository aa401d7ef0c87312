
/*
 * Bundles twenty-one ValueForGui<double> limits (DimFaktor, MppUFaktor and Iwr pairs,
 * temperatures, irradiance values, Schieflast, MaxSystemSpannung) with four bool switches in one
 * object. The constructor fills eighteen of the limits from ValueForGUIFactory, each keyed by a
 * GUIValueIds entry, and gives the switches fixed defaults. Every property is a plain get/set over
 * its own private backing field. No member checks or updates another, so any rule tying a limit to
 * its switch lives in the code that reads this object.
 */
namespace QuareTix.PV.Main.Inverter
{
	public class VerschaltungsGrenzen
	{
		/// <summary>
		/// Only the three *Sicherheit members are skipped here; every other ValueForGui member gets
		/// its own factory call, and the result is stored without any check.
		/// </summary>
		public VerschaltungsGrenzen()
		{
			// Min and max DimFaktor each come as an absolute and a relative value, read from four
			// distinct keys.
			this.AbsMinDimFaktor = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.MinimalerDimensionierungsfaktor);
			this.RelMinDimFaktor = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.MinimalerDimensionierungsfaktorRelativ);
			this.AbsMaxDimFaktor = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.MaximalerDimensionierungsfaktor);
			this.RelMaxDimFaktor = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.MaximalerDimensionierungsfaktorRelativ);
			// Starts false; nothing in this class changes it, so only a caller's setter turns it
			// on.
			this.IstDimFaktorBerechnen = false;
			// MppUFaktor and Iwr limits use the same relative/absolute pairing, each pair read
			// from two separate keys.
			this.RelMaxMppUFaktor = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.RelMaxUmpp);
			this.AbsMaxMppUFaktor = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.AbsMaxUmpp);
			this.RelMinMppUFaktor = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.RelMinUmpp);
			this.AbsMinMppUFaktor = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.AbsMinUmpp);
			this.RelMaxIwr = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.RelMaxStrom);
			this.AbsMaxIwr = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.AbsMaxStrom);
			this.TminMppU = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.TemperaturMinMPP);
			this.TmaxMppU = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.TemperaturMaxMPP);
			this.TleerU = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.TemperaturULeer);
			// All three irradiance members use the same Einstrahlung key, but each gets its own
			// call and its own field, so each can later be reassigned without touching the other
			// two.
			this.GMinMppU = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.Einstrahlung);
			this.GMaxMppU = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.Einstrahlung);
			this.GLeerU = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.Einstrahlung);
			// Of the four switches only IstSchieflast starts true; Schieflast and
			// MaxSystemSpannung are filled whatever their switch says.
			this.NecTemperatures = false;
			this.IstSchieflast = true;
			this.Schieflast = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.Schieflastwert);
			this.IstMaxSystemSpannung = false;
			this.MaxSystemSpannung = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.Systemspannung);
		}

		/// <summary>
		/// Each backing field is read and written only by its own property accessors.
		/// </summary>
		private bool IstDimFaktorBerechnenBacking_;
		private ValueForGui<double> AbsMaxDimFaktorBacking_;
		private ValueForGui<double> AbsMaxMppUFaktorBacking_;
		private ValueForGui<double> AbsMaxIwrBacking_;
		private ValueForGui<double> AbsMinDimFaktorBacking_;
		private ValueForGui<double> AbsMinMppUFaktorBacking_;
		private ValueForGui<double> GLeerUBacking_;
		private ValueForGui<double> GMaxMppUBacking_;
		private ValueForGui<double> GMinMppUBacking_;
		private bool IstMaxSystemSpannungBacking_;
		private bool IstSchieflastBacking_;
		private ValueForGui<double> MaxSystemSpannungBacking_;
		private bool NecTemperaturesBacking_;
		private ValueForGui<double> RelMaxDimFaktorBacking_;
		private ValueForGui<double> RelMaxMppUFaktorBacking_;
		private ValueForGui<double> RelMaxIwrBacking_;
		private ValueForGui<double> RelMinDimFaktorBacking_;
		private ValueForGui<double> RelMinMppUFaktorBacking_;
		private ValueForGui<double> SchieflastBacking_;
		/// <summary>
		/// TleerSicherheitBacking_, TmaxMppSicherheitBacking_ and TminMppSicherheitBacking_ are
		/// never assigned by the constructor, so they keep their field default until their setters
		/// run.
		/// </summary>
		private ValueForGui<double> TleerSicherheitBacking_;
		private ValueForGui<double> TleerUBacking_;
		private ValueForGui<double> TmaxMppUBacking_;
		private ValueForGui<double> TminMppUBacking_;
		private ValueForGui<double> TmaxMppSicherheitBacking_;
		private ValueForGui<double> TminMppSicherheitBacking_;

		/// <summary>
		/// The setter stores whatever it is given with no range check, and the getter returns
		/// exactly what was last stored.
		/// </summary>
		public ValueForGui<double> AbsMaxDimFaktor
		{
			
			get
			{
				return this.AbsMaxDimFaktorBacking_;
			}
			
			
			set
			{
				this.AbsMaxDimFaktorBacking_ = value;
			}
		}

		public ValueForGui<double> AbsMaxMppUFaktor
		{
			
			get
			{
				return this.AbsMaxMppUFaktorBacking_;
			}
			
			
			set
			{
				this.AbsMaxMppUFaktorBacking_ = value;
			}
		}

		public ValueForGui<double> AbsMaxIwr
		{
			
			get
			{
				return this.AbsMaxIwrBacking_;
			}
			
			
			set
			{
				this.AbsMaxIwrBacking_ = value;
			}
		}

		public ValueForGui<double> AbsMinDimFaktor
		{
			
			get
			{
				return this.AbsMinDimFaktorBacking_;
			}
			
			
			set
			{
				this.AbsMinDimFaktorBacking_ = value;
			}
		}

		public ValueForGui<double> AbsMinMppUFaktor
		{
			
			get
			{
				return this.AbsMinMppUFaktorBacking_;
			}
			
			
			set
			{
				this.AbsMinMppUFaktorBacking_ = value;
			}
		}

		public ValueForGui<double> GLeerU
		{
			
			get
			{
				return this.GLeerUBacking_;
			}
			
			
			set
			{
				this.GLeerUBacking_ = value;
			}
		}

		public ValueForGui<double> GMaxMppU
		{
			
			get
			{
				return this.GMaxMppUBacking_;
			}
			
			
			set
			{
				this.GMaxMppUBacking_ = value;
			}
		}

		public ValueForGui<double> GMinMppU
		{
			
			get
			{
				return this.GMinMppUBacking_;
			}
			
			
			set
			{
				this.GMinMppUBacking_ = value;
			}
		}

		/// <summary>
		/// Plain flag; setting it changes no other member.
		/// </summary>
		public bool IstDimFaktorBerechnen
		{
			
			get
			{
				return this.IstDimFaktorBerechnenBacking_;
			}
			
			
			set
			{
				this.IstDimFaktorBerechnenBacking_ = value;
			}
		}

		public bool IstMaxSystemSpannung
		{
			
			get
			{
				return this.IstMaxSystemSpannungBacking_;
			}
			
			
			set
			{
				this.IstMaxSystemSpannungBacking_ = value;
			}
		}

		public bool IstSchieflast
		{
			
			get
			{
				return this.IstSchieflastBacking_;
			}
			
			
			set
			{
				this.IstSchieflastBacking_ = value;
			}
		}

		/// <summary>
		/// Holds a factory value from construction on, even while IstMaxSystemSpannung is false.
		/// </summary>
		public ValueForGui<double> MaxSystemSpannung
		{
			
			get
			{
				return this.MaxSystemSpannungBacking_;
			}
			
			
			set
			{
				this.MaxSystemSpannungBacking_ = value;
			}
		}

		public bool NecTemperatures
		{
			
			get
			{
				return this.NecTemperaturesBacking_;
			}
			
			
			set
			{
				this.NecTemperaturesBacking_ = value;
			}
		}

		public ValueForGui<double> RelMaxDimFaktor
		{
			
			get
			{
				return this.RelMaxDimFaktorBacking_;
			}
			
			
			set
			{
				this.RelMaxDimFaktorBacking_ = value;
			}
		}

		public ValueForGui<double> RelMaxMppUFaktor
		{
			
			get
			{
				return this.RelMaxMppUFaktorBacking_;
			}
			
			
			set
			{
				this.RelMaxMppUFaktorBacking_ = value;
			}
		}

		public ValueForGui<double> RelMaxIwr
		{
			
			get
			{
				return this.RelMaxIwrBacking_;
			}
			
			
			set
			{
				this.RelMaxIwrBacking_ = value;
			}
		}

		public ValueForGui<double> RelMinDimFaktor
		{
			
			get
			{
				return this.RelMinDimFaktorBacking_;
			}
			
			
			set
			{
				this.RelMinDimFaktorBacking_ = value;
			}
		}

		public ValueForGui<double> RelMinMppUFaktor
		{
			
			get
			{
				return this.RelMinMppUFaktorBacking_;
			}
			
			
			set
			{
				this.RelMinMppUFaktorBacking_ = value;
			}
		}

		public ValueForGui<double> Schieflast
		{
			
			get
			{
				return this.SchieflastBacking_;
			}
			
			
			set
			{
				this.SchieflastBacking_ = value;
			}
		}

		/// <summary>
		/// Still at its field default after construction, so a caller must assign it before reading
		/// through it.
		/// </summary>
		public ValueForGui<double> TleerSicherheit
		{
			
			get
			{
				return this.TleerSicherheitBacking_;
			}
			
			
			set
			{
				this.TleerSicherheitBacking_ = value;
			}
		}

		public ValueForGui<double> TleerU
		{
			
			get
			{
				return this.TleerUBacking_;
			}
			
			
			set
			{
				this.TleerUBacking_ = value;
			}
		}

		public ValueForGui<double> TmaxMppU
		{
			
			get
			{
				return this.TmaxMppUBacking_;
			}
			
			
			set
			{
				this.TmaxMppUBacking_ = value;
			}
		}

		public ValueForGui<double> TminMppU
		{
			
			get
			{
				return this.TminMppUBacking_;
			}
			
			
			set
			{
				this.TminMppUBacking_ = value;
			}
		}

		/// <summary>
		/// Unlike TmaxMppU and TminMppU, this is not set by the constructor.
		/// </summary>
		public ValueForGui<double> TmaxMppSicherheit
		{
			
			get
			{
				return this.TmaxMppSicherheitBacking_;
			}
			
			
			set
			{
				this.TmaxMppSicherheitBacking_ = value;
			}
		}

		/// <summary>
		/// Like TmaxMppSicherheit, this gets a value only through this setter.
		/// </summary>
		public ValueForGui<double> TminMppSicherheit
		{
			
			get
			{
				return this.TminMppSicherheitBacking_;
			}
			
			
			set
			{
				this.TminMppSicherheitBacking_ = value;
			}
		}
	}
}
