/*
 * Holds one module record as an Entity Framework entity: a set of nullable number, flag and count
 * values on top of the shared Product base, plus a link to one PV_CellTyp. Every scalar setter
 * runs the same three steps: tell the change tracker a change is coming, store the value through
 * StructuralObject.SetValidValue, then report that it changed. This gives an attached object
 * context a before and after notice for each assignment. The property names handed to the tracker
 * are fetched from LocalizedStrings.ResourceStrings by index, not written as literals. The cell
 * type has no backing field; both navigation members fetch it on each access through the
 * relationship manager. CreatePV_Module fills only the base values, leaving every module value
 * null and no cell type set.
 */
using System;
using System.Data.Objects.DataClasses;
using System.Data.EntityClient;
using System.Runtime.Serialization;
using System.Xml.Serialization;
using System.ComponentModel;
using QuareTix.PV.Contracts;

namespace QuareTix.PV.DB.Version20
{
    /// <summary>
    /// Maps the class to the PV_Module entity type in the QuareTix.DB.PV conceptual namespace so
    /// queries can build and track it. Serializable and DataContract allow binary and data contract
    /// serialization. IsReference=true writes an object reached twice in a graph once and refers
    /// back to it, which stops cyclic graphs from recursing without end.
    /// </summary>
    [EdmEntityTypeAttribute(NamespaceName="QuareTix.DB.PV", Name="PV_Module")]
    [Serializable()]
    [DataContractAttribute(IsReference=true)]
    public class PV_Module : Product, IProduct
    {
        /// <summary>
        /// Marks the value as a nullable scalar that is not part of the entity key and adds it to
        /// the data contract. Every scalar property below carries this same pair, so any of them
        /// may be stored and sent as null.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public Nullable<double> Nennleistung
        {
            // The getter only returns the backing field. Reading a scalar never asks the
            // relationship manager or the object context for anything.
            get
            {
                return _Nennleistung;
            }
            set
            {
                // This must run before the field changes so an attached tracker can take the
                // current value as the original. The tracker then expects the matching changed
                // call for the same property. If the order is reversed or one call is dropped, an
                // attached entity's change tracking no longer lines up.
                this.ReportPropertyChanging(LocalizedStrings.ResourceStrings.GetString(11628));
                // For a Nullable<double> this hands the value through, so null, NaN or a negative
                // number is stored as given. No range is enforced anywhere in this class.
                this._Nennleistung = StructuralObject.SetValidValue(value);
                // Raised only after the assignment, so listeners reading the property in their
                // handler already see the new value. The name comes from the same resource table
                // under a separate index.
                this.ReportPropertyChanged(LocalizedStrings.ResourceStrings.GetString(11656));
            }
        }
        /// <summary>
        /// Null on a new instance, including one made by CreatePV_Module, until the setter stores a
        /// value.
        /// </summary>
        private Nullable<double> _Nennleistung;
    
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public Nullable<double> Modulwirkungsgrad
        {
            get
            {
                return _Modulwirkungsgrad;
            }
            set
            {
                // Nothing compares the old and new values. Assigning 0.18 over a stored 0.18 still
                // raises both notices, which can flag an attached entity as modified with no real
                // change.
                this.ReportPropertyChanging(LocalizedStrings.ResourceStrings.GetString(11684));
                this._Modulwirkungsgrad = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged(LocalizedStrings.ResourceStrings.GetString(11722));
            }
        }
        private Nullable<double> _Modulwirkungsgrad;
    
        /// <summary>
        /// Hoehe, Breite and Tiefe are stored separately, with no shared unit handling or
        /// cross-check between them. Setting one raises notices only for that one property.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public Nullable<double> Hoehe
        {
            get
            {
                return _Hoehe;
            }
            set
            {
                this.ReportPropertyChanging(LocalizedStrings.ResourceStrings.GetString(11760));
                this._Hoehe = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged(LocalizedStrings.ResourceStrings.GetString(11774));
            }
        }
        private Nullable<double> _Hoehe;
    
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public Nullable<double> Breite
        {
            get
            {
                return _Breite;
            }
            set
            {
                this.ReportPropertyChanging(LocalizedStrings.ResourceStrings.GetString(11788));
                this._Breite = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged(LocalizedStrings.ResourceStrings.GetString(11804));
            }
        }
        private Nullable<double> _Breite;
    
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public Nullable<double> Tiefe
        {
            get
            {
                return _Tiefe;
            }
            set
            {
                this.ReportPropertyChanging(LocalizedStrings.ResourceStrings.GetString(11820));
                this._Tiefe = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged(LocalizedStrings.ResourceStrings.GetString(11834));
            }
        }
        private Nullable<double> _Tiefe;
    
        /// <summary>
        /// Stored on its own like the sizes above. Nothing ties it to Breite or Hoehe, so a value
        /// larger than either is accepted.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public Nullable<double> Rahmenbreite
        {
            get
            {
                return _Rahmenbreite;
            }
            set
            {
                this.ReportPropertyChanging(LocalizedStrings.ResourceStrings.GetString(11848));
                this._Rahmenbreite = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged(LocalizedStrings.ResourceStrings.GetString(11876));
            }
        }
        private Nullable<double> _Rahmenbreite;
    
        /// <summary>
        /// The getter and setter repeat the shared pattern. Only the backing field and the two
        /// resource indices change from one property to the next.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public Nullable<double> Kurzschlussstrom
        {
            get
            {
                return _Kurzschlussstrom;
            }
            set
            {
                this.ReportPropertyChanging(LocalizedStrings.ResourceStrings.GetString(11904));
                this._Kurzschlussstrom = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged(LocalizedStrings.ResourceStrings.GetString(11940));
            }
        }
        private Nullable<double> _Kurzschlussstrom;
    
        /// <summary>
        /// None of the scalar properties is computed from another. Each one is only ever set
        /// directly, so callers must supply every value they need.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public Nullable<double> Leerlaufspannung
        {
            get
            {
                return _Leerlaufspannung;
            }
            set
            {
                this.ReportPropertyChanging(LocalizedStrings.ResourceStrings.GetString(11976));
                this._Leerlaufspannung = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged(LocalizedStrings.ResourceStrings.GetString(12012));
            }
        }
        private Nullable<double> _Leerlaufspannung;
    
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public Nullable<double> Spannungskoeffizient
        {
            get
            {
                return _Spannungskoeffizient;
            }
            set
            {
                this.ReportPropertyChanging(LocalizedStrings.ResourceStrings.GetString(12048));
                this._Spannungskoeffizient = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged(LocalizedStrings.ResourceStrings.GetString(12092));
            }
        }
        private Nullable<double> _Spannungskoeffizient;
    
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public Nullable<double> Stromkoeffizient
        {
            get
            {
                return _Stromkoeffizient;
            }
            set
            {
                this.ReportPropertyChanging(LocalizedStrings.ResourceStrings.GetString(12136));
                this._Stromkoeffizient = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged(LocalizedStrings.ResourceStrings.GetString(12172));
            }
        }
        private Nullable<double> _Stromkoeffizient;
    
        /// <summary>
        /// Spannung_im_MPP and Strom_im_MPP are both stored rather than derived. Changing one
        /// leaves the other and every other value as it was.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public Nullable<double> Spannung_im_MPP
        {
            get
            {
                return _Spannung_im_MPP;
            }
            set
            {
                this.ReportPropertyChanging(LocalizedStrings.ResourceStrings.GetString(12208));
                this._Spannung_im_MPP = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged(LocalizedStrings.ResourceStrings.GetString(12242));
            }
        }
        private Nullable<double> _Spannung_im_MPP;
    
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public Nullable<double> Strom_im_MPP
        {
            get
            {
                return _Strom_im_MPP;
            }
            set
            {
                this.ReportPropertyChanging(LocalizedStrings.ResourceStrings.GetString(12276));
                this._Strom_im_MPP = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged(LocalizedStrings.ResourceStrings.GetString(12304));
            }
        }
        private Nullable<double> _Strom_im_MPP;
    
        /// <summary>
        /// Max_Systemspannung follows the same store-and-notify steps with no upper or lower limit
        /// applied on assignment.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public Nullable<double> Max_Systemspannung
        {
            get
            {
                return _Max_Systemspannung;
            }
            set
            {
                this.ReportPropertyChanging(LocalizedStrings.ResourceStrings.GetString(12332));
                this._Max_Systemspannung = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged(LocalizedStrings.ResourceStrings.GetString(12372));
            }
        }
        private Nullable<double> _Max_Systemspannung;
    
        /// <summary>
        /// Alpha and Epsilon are plain stored doubles. Setting either one updates nothing else in
        /// the entity.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public Nullable<double> Alpha
        {
            get
            {
                return _Alpha;
            }
            set
            {
                this.ReportPropertyChanging(LocalizedStrings.ResourceStrings.GetString(12412));
                this._Alpha = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged(LocalizedStrings.ResourceStrings.GetString(12426));
            }
        }
        private Nullable<double> _Alpha;
    
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public Nullable<double> Epsilon
        {
            get
            {
                return _Epsilon;
            }
            set
            {
                this.ReportPropertyChanging(LocalizedStrings.ResourceStrings.GetString(12440));
                this._Epsilon = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged(LocalizedStrings.ResourceStrings.GetString(12458));
            }
        }
        private Nullable<double> _Epsilon;
    
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public Nullable<double> Gewicht
        {
            get
            {
                return _Gewicht;
            }
            set
            {
                this.ReportPropertyChanging(LocalizedStrings.ResourceStrings.GetString(12476));
                this._Gewicht = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged(LocalizedStrings.ResourceStrings.GetString(12494));
            }
        }
        private Nullable<double> _Gewicht;
    
        /// <summary>
        /// ModKap and Winkelk keep the same nullable store-and-notify pattern. A null here stays
        /// null through serialization because each carries a DataMember.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public Nullable<double> ModKap
        {
            get
            {
                return _ModKap;
            }
            set
            {
                this.ReportPropertyChanging(LocalizedStrings.ResourceStrings.GetString(12512));
                this._ModKap = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged(LocalizedStrings.ResourceStrings.GetString(12528));
            }
        }
        private Nullable<double> _ModKap;
    
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public Nullable<double> Winkelk
        {
            get
            {
                return _Winkelk;
            }
            set
            {
                this.ReportPropertyChanging(LocalizedStrings.ResourceStrings.GetString(12544));
                this._Winkelk = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged(LocalizedStrings.ResourceStrings.GetString(12562));
            }
        }
        private Nullable<double> _Winkelk;
    
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public Nullable<double> Leistungskoeffizient
        {
            get
            {
                return _Leistungskoeffizient;
            }
            set
            {
                this.ReportPropertyChanging(LocalizedStrings.ResourceStrings.GetString(12580));
                this._Leistungskoeffizient = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged(LocalizedStrings.ResourceStrings.GetString(12624));
            }
        }
        private Nullable<double> _Leistungskoeffizient;
    
        /// <summary>
        /// The value is stored exactly as given. This class does no scaling or percent conversion,
        /// so 5 and 0.05 are kept as two different values.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public Nullable<double> Toleranz_proz
        {
            get
            {
                return _Toleranz_proz;
            }
            set
            {
                this.ReportPropertyChanging(LocalizedStrings.ResourceStrings.GetString(12668));
                this._Toleranz_proz = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged(LocalizedStrings.ResourceStrings.GetString(12698));
            }
        }
        private Nullable<double> _Toleranz_proz;
    
        /// <summary>
        /// Uoc2, Isc2, Umpp2, Impp2, G2 and T2 each follow the same pattern and may each be null on
        /// its own. A reader using them as a group has to check HasValue on every one first.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public Nullable<double> Uoc2
        {
            get
            {
                return _Uoc2;
            }
            set
            {
                this.ReportPropertyChanging(LocalizedStrings.ResourceStrings.GetString(12728));
                this._Uoc2 = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged(LocalizedStrings.ResourceStrings.GetString(12740));
            }
        }
        private Nullable<double> _Uoc2;
    
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public Nullable<double> Isc2
        {
            get
            {
                return _Isc2;
            }
            set
            {
                this.ReportPropertyChanging(LocalizedStrings.ResourceStrings.GetString(12752));
                this._Isc2 = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged(LocalizedStrings.ResourceStrings.GetString(12764));
            }
        }
        private Nullable<double> _Isc2;
    
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public Nullable<double> Umpp2
        {
            get
            {
                return _Umpp2;
            }
            set
            {
                this.ReportPropertyChanging(LocalizedStrings.ResourceStrings.GetString(12776));
                this._Umpp2 = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged(LocalizedStrings.ResourceStrings.GetString(12790));
            }
        }
        private Nullable<double> _Umpp2;
    
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public Nullable<double> Impp2
        {
            get
            {
                return _Impp2;
            }
            set
            {
                this.ReportPropertyChanging(LocalizedStrings.ResourceStrings.GetString(12804));
                this._Impp2 = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged(LocalizedStrings.ResourceStrings.GetString(12818));
            }
        }
        private Nullable<double> _Impp2;
    
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public Nullable<double> G2
        {
            get
            {
                return _G2;
            }
            set
            {
                this.ReportPropertyChanging(LocalizedStrings.ResourceStrings.GetString(12832));
                this._G2 = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged(LocalizedStrings.ResourceStrings.GetString(12840));
            }
        }
        private Nullable<double> _G2;
    
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public Nullable<double> T2
        {
            get
            {
                return _T2;
            }
            set
            {
                this.ReportPropertyChanging(LocalizedStrings.ResourceStrings.GetString(12848));
                this._T2 = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged(LocalizedStrings.ResourceStrings.GetString(12856));
            }
        }
        private Nullable<double> _T2;
    
        /// <summary>
        /// Nullable&lt;bool&gt; has three states. A test such as MitStandardteillastverhalten ==
        /// true treats null like false, while reading .Value on a null instance throws
        /// InvalidOperationException.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public Nullable<bool> MitStandardteillastverhalten
        {
            get
            {
                return _MitStandardteillastverhalten;
            }
            set
            {
                this.ReportPropertyChanging(LocalizedStrings.ResourceStrings.GetString(12864));
                this._MitStandardteillastverhalten = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged(LocalizedStrings.ResourceStrings.GetString(12924));
            }
        }
        private Nullable<bool> _MitStandardteillastverhalten;
    
        /// <summary>
        /// IstBeschaedigt can also be null, so "not known" differs from false. A filter on == false
        /// skips records where nothing was stored.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public Nullable<bool> IstBeschaedigt
        {
            get
            {
                return _IstBeschaedigt;
            }
            set
            {
                this.ReportPropertyChanging(LocalizedStrings.ResourceStrings.GetString(12984));
                this._IstBeschaedigt = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged(LocalizedStrings.ResourceStrings.GetString(13016));
            }
        }
        private Nullable<bool> _IstBeschaedigt;
    
        /// <summary>
        /// Nothing here links NegProz and PosProz. A caller can set one and leave the other null,
        /// and either may hold any double, negative ones included.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public Nullable<double> NegProz
        {
            get
            {
                return _NegProz;
            }
            set
            {
                this.ReportPropertyChanging(LocalizedStrings.ResourceStrings.GetString(13048));
                this._NegProz = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged(LocalizedStrings.ResourceStrings.GetString(13066));
            }
        }
        private Nullable<double> _NegProz;
    
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public Nullable<double> PosProz
        {
            get
            {
                return _PosProz;
            }
            set
            {
                this.ReportPropertyChanging(LocalizedStrings.ResourceStrings.GetString(13084));
                this._PosProz = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged(LocalizedStrings.ResourceStrings.GetString(13102));
            }
        }
        private Nullable<double> _PosProz;
    
        /// <summary>
        /// NurTrafoWR shares the three-state rule of the other flags: null, true and false are all
        /// stored as given.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public Nullable<bool> NurTrafoWR
        {
            get
            {
                return _NurTrafoWR;
            }
            set
            {
                this.ReportPropertyChanging(LocalizedStrings.ResourceStrings.GetString(13120));
                this._NurTrafoWR = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged(LocalizedStrings.ResourceStrings.GetString(13144));
            }
        }
        private Nullable<bool> _NurTrafoWR;
    
        /// <summary>
        /// Erhoehung_U0 is stored as it is and does not change Leerlaufspannung or Uoc2. Any use of
        /// the two together happens outside this class.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public Nullable<double> Erhoehung_U0
        {
            get
            {
                return _Erhoehung_U0;
            }
            set
            {
                this.ReportPropertyChanging(LocalizedStrings.ResourceStrings.GetString(13168));
                this._Erhoehung_U0 = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged(LocalizedStrings.ResourceStrings.GetString(13196));
            }
        }
        private Nullable<double> _Erhoehung_U0;
    
        /// <summary>
        /// A Nullable&lt;int&gt; with no range check, so a count of 0 or a negative count is
        /// accepted and stored.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public Nullable<int> AnzahlZellen
        {
            get
            {
                return _AnzahlZellen;
            }
            set
            {
                this.ReportPropertyChanging(LocalizedStrings.ResourceStrings.GetString(13224));
                this._AnzahlZellen = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged(LocalizedStrings.ResourceStrings.GetString(13252));
            }
        }
        private Nullable<int> _AnzahlZellen;
    
        /// <summary>
        /// AnzahlDioden is not checked against AnzahlZellen. For example, 60 cells with 0 diodes,
        /// or 0 cells with 3 diodes, are both stored without complaint.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public Nullable<int> AnzahlDioden
        {
            get
            {
                return _AnzahlDioden;
            }
            set
            {
                this.ReportPropertyChanging(LocalizedStrings.ResourceStrings.GetString(13280));
                this._AnzahlDioden = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged(LocalizedStrings.ResourceStrings.GetString(13308));
            }
        }
        private Nullable<int> _AnzahlDioden;
    
        /// <summary>
        /// A flag with the usual three states. Setting it does not change AnzahlZellen or
        /// AnzahlDioden.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public Nullable<bool> IstStandardZellverschaltung
        {
            get
            {
                return _IstStandardZellverschaltung;
            }
            set
            {
                this.ReportPropertyChanging(LocalizedStrings.ResourceStrings.GetString(13336));
                this._IstStandardZellverschaltung = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged(LocalizedStrings.ResourceStrings.GetString(13394));
            }
        }
        private Nullable<bool> _IstStandardZellverschaltung;
    
        /// <summary>
        /// Binds the property to the FK_PV_Modules_CellType relationship, ending at the
        /// PV_CellTypes role. XmlIgnore and SoapIgnore leave the related object out of XML and SOAP
        /// output. DataMember still includes it in data contract serialization.
        /// </summary>
        [EdmRelationshipNavigationPropertyAttribute("QuareTix.DB.PV", "FK_PV_Modules_CellType", "PV_CellTypes")]
        [XmlIgnoreAttribute()]
        [SoapIgnore()]
        [DataMemberAttribute()]
        public PV_CellTyp PV_CellTyp
        {
            get
            {
                // Each read asks the relationship manager for the reference again rather than
                // caching it. The two resource strings name the relationship and the far-end role.
                // Value holds whatever the reference currently has, which is null when nothing is
                // related or the related object is not loaded.
                return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<PV_CellTyp>(LocalizedStrings.ResourceStrings.GetString(13452), LocalizedStrings.ResourceStrings.GetString(13542)).Value;
            }
            // Assigning Value replaces the current link. Assigning null removes it, so the module
            // then has no cell type.
            set
            {
                ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<PV_CellTyp>(LocalizedStrings.ResourceStrings.GetString(13570), LocalizedStrings.ResourceStrings.GetString(13660)).Value = value;
            }
        }
    
        /// <summary>
        /// Hidden from designer property grids, but public so callers can reach the EntityReference
        /// itself, for example to call Load or read IsLoaded and EntityKey.
        /// </summary>
        [BrowsableAttribute(false)]
        [DataMemberAttribute()]
        public EntityReference<PV_CellTyp> PV_CellTypReference
        {
            get
            {
                // Uses the same relationship and role as PV_CellTyp, so both members show one
                // shared reference and a change through either is visible through the other.
                return ((IEntityWithRelationships)this).RelationshipManager.GetRelatedReference<PV_CellTyp>(LocalizedStrings.ResourceStrings.GetString(13688), LocalizedStrings.ResourceStrings.GetString(13778));
            }
            set
            {
                // Null is ignored and the current reference stays as it is. A non-null reference,
                // such as one rebuilt during data contract deserialization, is attached to this
                // entity's relationship manager by InitializeRelatedReference.
                if ((value != null))
                {
                    ((IEntityWithRelationships)this).RelationshipManager.InitializeRelatedReference<PV_CellTyp>(LocalizedStrings.ResourceStrings.GetString(13806), LocalizedStrings.ResourceStrings.GetString(13896), value);
                }
            }
        }
    
        /// <summary>
        /// NoInlining keeps the factory as a separate method frame. It fills only the non-nullable
        /// values declared on the base type and does nothing to check them, so a null name passes
        /// straight through.
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
    public static PV_Module CreatePV_Module(global::System.Guid id, global::System.Int32 version, global::System.String name, global::System.String createdBy, global::System.DateTime createdAt, global::System.DateTime updatedAt)
        {
            // A fresh instance starts with every module value null and no cell type. Only the six
            // base values below are assigned.
            PV_Module pV_Module = new PV_Module();
            pV_Module.ID = id;
            pV_Module.Version = version;
            pV_Module.Name = name;
            pV_Module.CreatedBy = createdBy;
            pV_Module.CreatedAt = createdAt;
            pV_Module.UpdatedAt = updatedAt;
            // For example, CreatePV_Module(id, 1, "A", "u", t, t) returns an entity whose Version
            // is 1, whose CreatedAt and UpdatedAt are both t, and whose Nennleistung and
            // PV_CellTyp are still null.
            return pV_Module;
        }
    }
}
