/*
 * Builds an Entity Framework entity type that extends Product with thirty-one nullable scalar
 * values, each kept in its own private field and exposed through a property for serialization and
 * change tracking. A caller creates an instance with the static factory, which sets only the six
 * values declared outside this class and leaves every value declared here null. Every setter here
 * runs the same sequence: report the coming change under the property's name, pass the value
 * through StructuralObject.SetValidValue into the backing field, then report that the change is
 * done. Getters return the field directly with no computation, so the fields are the only state
 * and no property depends on another.
 */
namespace QuareTix.PV.DB.Version20
{
    using System;
    using System.Data.Objects.DataClasses;
    using System.Runtime.CompilerServices;
    using System.Runtime.Serialization;

    /// <summary>
    /// IsReference=true makes DataContractSerializer write each instance once and point back to it
    /// on later encounters, so an object reached twice in one graph is not duplicated and a cycle
    /// does not recurse endlessly. The EdmEntityType attribute ties the class to the model type
    /// PV_InvGridConn in namespace QuareTix.DB.PV; that mapping follows these strings, not the CLR
    /// namespace, so renaming the class or its namespace alone leaves the model name unchanged.
    /// </summary>
    [DataContract(IsReference=true)]
    [Serializable()]
    [EdmEntityTypeAttribute(NamespaceName="QuareTix.DB.PV", Name="PV_InvGridConn")]
    public class PV_InvGridConn : Product
    {
        #region Factory Method
        
        /// <summary>
        /// Create a new PV_InvGridConn object.
        /// </summary>
        /// <param name="id">Initial value of the ID property.</param>
        /// <param name="version">Initial value of the Version property.</param>
        /// <param name="name">Initial value of the Name property.</param>
        /// <param name="createdBy">Initial value of the CreatedBy property.</param>
        /// <param name="createdAt">Initial value of the CreatedAt property.</param>
        /// <param name="updatedAt">Initial value of the UpdatedAt property.</param>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static PV_InvGridConn CreatePV_InvGridConn(System.Guid id, int version, global::System.String name, global::System.String createdBy, global::System.DateTime createdAt, global::System.DateTime updatedAt)
        {
            // The parameterless constructor runs first, so every field declared in this class
            // starts as null; nothing in this method attaches the new object to a context.
            PV_InvGridConn pV_InvGridConn = new PV_InvGridConn();
            // The assignments go through the properties rather than fields, so each one runs the
            // change reporting of those setters; no argument is checked here, so a null name or
            // createdBy reaches its setter unchanged.
            pV_InvGridConn.ID = id;
            pV_InvGridConn.Version = version;
            pV_InvGridConn.Name = name;
            pV_InvGridConn.CreatedBy = createdBy;
            pV_InvGridConn.CreatedAt = createdAt;
            // createdAt and updatedAt are stored independently; nothing here requires updatedAt to
            // be at or after createdAt.
            pV_InvGridConn.UpdatedAt = updatedAt;
            // Any of the nullable values below must be set on the returned object afterwards, for
            // example by assigning Nennleistung_DC = 5000.0 after the factory call.
            return pV_InvGridConn;
        }

        #endregion
        #region Primitive Properties
        
        /// <summary>
        /// IsNullable=true lets the store column hold null and EntityKeyProperty=false keeps the
        /// value out of the entity key; every scalar property in this class carries the same pair,
        /// so each can be null in the store and none of them takes part in identity.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMember()]
        public Nullable<global::System.Double> Nennleistung_DC
        {
            // NoInlining stops the JIT from inlining this accessor, so each get and set stays a
            // real call; every accessor in the class carries the same attribute.
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                // Returns the stored value as is; null means nothing was assigned or loaded, which
                // is a different state from 0.0.
                return _Nennleistung_DC;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                // The changing report must come before the field write so change tracking can
                // capture the old value; the string must equal the property name exactly, because
                // it is how the tracker finds the member.
                this.ReportPropertyChanging("Nennleistung_DC");
                // This setter makes no range check of its own; whatever SetValidValue returns for
                // the nullable value is what gets stored.
                this._Nennleistung_DC = StructuralObject.SetValidValue(value);
                // The changed report comes after the write so listeners read the new value; the
                // setter never compares old and new, so assigning 5000.0 twice in a row still
                // reports two changes.
                this.ReportPropertyChanged("Nennleistung_DC");
            }
        }
        /// <summary>
        /// Only the getter and setter touch this field; writing it directly from inside the class
        /// would store a value without any change report, so tracking would not see it.
        /// </summary>
        private Nullable<global::System.Double> _Nennleistung_DC;
    
        /// <summary>
        /// Arithmetic on these nullable doubles is lifted: with Nennleistung_DC at 5000.0 and
        /// Nennleistung_AC null, Nennleistung_AC / Nennleistung_DC gives null rather than an
        /// exception, while 4600.0 / 5000.0 would give 0.92.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMember()]
        public Nullable<global::System.Double> Nennleistung_AC
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return _Nennleistung_AC;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.ReportPropertyChanging("Nennleistung_AC");
                this._Nennleistung_AC = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("Nennleistung_AC");
            }
        }
        private Nullable<global::System.Double> _Nennleistung_AC;
    
        /// <summary>
        /// MaxLeistung_AC is stored independently of Nennleistung_AC; no setter compares the two,
        /// so a value below Nennleistung_AC is kept exactly as given.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMember()]
        public Nullable<global::System.Double> MaxLeistung_AC
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return _MaxLeistung_AC;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.ReportPropertyChanging("MaxLeistung_AC");
                this._MaxLeistung_AC = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("MaxLeistung_AC");
            }
        }
        private Nullable<global::System.Double> _MaxLeistung_AC;
    
        /// <summary>
        /// Comparisons with a null operand are false: if Einspeisung_ab_kw is null, both x &gt;
        /// Einspeisung_ab_kw and x &lt;= Einspeisung_ab_kw evaluate false for any x, so a caller
        /// testing against it should check HasValue first.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMember()]
        public Nullable<global::System.Double> Einspeisung_ab_kw
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return _Einspeisung_ab_kw;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.ReportPropertyChanging("Einspeisung_ab_kw");
                this._Einspeisung_ab_kw = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("Einspeisung_ab_kw");
            }
        }
        private Nullable<global::System.Double> _Einspeisung_ab_kw;
    
        /// <summary>
        /// GetValueOrDefault() turns a null here into 0.0, which cannot be told apart from a stored
        /// 0.0; HasValue is the only way to separate the two cases.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMember()]
        public Nullable<global::System.Double> Standby_Verbrauch
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return _Standby_Verbrauch;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.ReportPropertyChanging("Standby_Verbrauch");
                this._Standby_Verbrauch = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("Standby_Verbrauch");
            }
        }
        private Nullable<global::System.Double> _Standby_Verbrauch;
    
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMember()]
        public Nullable<global::System.Double> Nacht_Verbrauch
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return _Nacht_Verbrauch;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.ReportPropertyChanging("Nacht_Verbrauch");
                this._Nacht_Verbrauch = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("Nacht_Verbrauch");
            }
        }
        private Nullable<global::System.Double> _Nacht_Verbrauch;
    
        /// <summary>
        /// Eta_MPP_20 and Eta_MPP_100 are unrelated in code; setting one never reads or changes the
        /// other.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMember()]
        public Nullable<global::System.Double> Eta_MPP_20
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return _Eta_MPP_20;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.ReportPropertyChanging("Eta_MPP_20");
                this._Eta_MPP_20 = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("Eta_MPP_20");
            }
        }
        private Nullable<global::System.Double> _Eta_MPP_20;
    
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMember()]
        public Nullable<global::System.Double> Eta_MPP_100
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return _Eta_MPP_100;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.ReportPropertyChanging("Eta_MPP_100");
                this._Eta_MPP_100 = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("Eta_MPP_100");
            }
        }
        private Nullable<global::System.Double> _Eta_MPP_100;
    
        /// <summary>
        /// U_MPP_Min and U_MPP_Max have independent setters, so nothing here keeps the minimum at
        /// or below the maximum; with U_MPP_Min at 200.0 and U_MPP_Max null, U_MPP_Min &lt;=
        /// U_MPP_Max evaluates to false.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMember()]
        public Nullable<global::System.Double> U_MPP_Min
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return _U_MPP_Min;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.ReportPropertyChanging("U_MPP_Min");
                this._U_MPP_Min = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("U_MPP_Min");
            }
        }
        private Nullable<global::System.Double> _U_MPP_Min;
    
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMember()]
        public Nullable<global::System.Double> MaxSpannung_DC
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return _MaxSpannung_DC;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.ReportPropertyChanging("MaxSpannung_DC");
                this._MaxSpannung_DC = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("MaxSpannung_DC");
            }
        }
        private Nullable<global::System.Double> _MaxSpannung_DC;
    
        /// <summary>
        /// No DataMember here sets Order, so DataContractSerializer writes these members
        /// alphabetically and their order in this file does not affect the serialized payload.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMember()]
        public Nullable<global::System.Double> U_MPP_Max
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return _U_MPP_Max;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.ReportPropertyChanging("U_MPP_Max");
                this._U_MPP_Max = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("U_MPP_Max");
            }
        }
        private Nullable<global::System.Double> _U_MPP_Max;
    
        /// <summary>
        /// Each setter raises its own pair of reports, so setting MaxStrom_DC and then Nennstrom_DC
        /// produces two separate changing and changed pairs, not one batched update.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMember()]
        public Nullable<global::System.Double> MaxStrom_DC
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return _MaxStrom_DC;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.ReportPropertyChanging("MaxStrom_DC");
                this._MaxStrom_DC = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("MaxStrom_DC");
            }
        }
        private Nullable<global::System.Double> _MaxStrom_DC;
    
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMember()]
        public Nullable<global::System.Double> Nennstrom_DC
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return _Nennstrom_DC;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.ReportPropertyChanging("Nennstrom_DC");
                this._Nennstrom_DC = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("Nennstrom_DC");
            }
        }
        private Nullable<global::System.Double> _Nennstrom_DC;
    
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMember()]
        public Nullable<global::System.Double> Max_PV_Leistung
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return _Max_PV_Leistung;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.ReportPropertyChanging("Max_PV_Leistung");
                this._Max_PV_Leistung = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("Max_PV_Leistung");
            }
        }
        private Nullable<global::System.Double> _Max_PV_Leistung;
    
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMember()]
        public Nullable<global::System.Double> Nennspannung_DC
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return _Nennspannung_DC;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.ReportPropertyChanging("Nennspannung_DC");
                this._Nennspannung_DC = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("Nennspannung_DC");
            }
        }
        private Nullable<global::System.Double> _Nennspannung_DC;
    
        /// <summary>
        /// C0, C5, C10, C20, C30, C50 and C100 are seven separate nullable doubles with no
        /// collection behind them; code that walks them must name each property in turn, and any
        /// one that was never set reads as null.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMember()]
        public Nullable<global::System.Double> C0
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return _C0;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.ReportPropertyChanging("C0");
                this._C0 = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("C0");
            }
        }
        private Nullable<global::System.Double> _C0;
    
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMember()]
        public Nullable<global::System.Double> C5
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return _C5;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.ReportPropertyChanging("C5");
                this._C5 = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("C5");
            }
        }
        private Nullable<global::System.Double> _C5;
    
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMember()]
        public Nullable<global::System.Double> C10
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return _C10;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.ReportPropertyChanging("C10");
                this._C10 = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("C10");
            }
        }
        private Nullable<global::System.Double> _C10;
    
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMember()]
        public Nullable<global::System.Double> C20
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return _C20;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.ReportPropertyChanging("C20");
                this._C20 = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("C20");
            }
        }
        private Nullable<global::System.Double> _C20;
    
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMember()]
        public Nullable<global::System.Double> C30
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return _C30;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.ReportPropertyChanging("C30");
                this._C30 = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("C30");
            }
        }
        private Nullable<global::System.Double> _C30;
    
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMember()]
        public Nullable<global::System.Double> C50
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return _C50;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.ReportPropertyChanging("C50");
                this._C50 = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("C50");
            }
        }
        private Nullable<global::System.Double> _C50;
    
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMember()]
        public Nullable<global::System.Double> C100
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return _C100;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.ReportPropertyChanging("C100");
                this._C100 = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("C100");
            }
        }
        private Nullable<global::System.Double> _C100;
    
        /// <summary>
        /// This is the only Int32 property in the class; assigning a double to it needs an explicit
        /// cast, which truncates toward zero, so (int)2.9 stores 2.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMember()]
        public Nullable<global::System.Int32> Anzahl_Einspeisephasen
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return _Anzahl_Einspeisephasen;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.ReportPropertyChanging("Anzahl_Einspeisephasen");
                this._Anzahl_Einspeisephasen = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("Anzahl_Einspeisephasen");
            }
        }
        private Nullable<global::System.Int32> _Anzahl_Einspeisephasen;
    
        /// <summary>
        /// A nullable bool has three states: if (Trafolos == true) treats null as false, while
        /// reading Trafolos.Value throws InvalidOperationException when the value is null.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMember()]
        public Nullable<global::System.Boolean> Trafolos
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return _Trafolos;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.ReportPropertyChanging("Trafolos");
                this._Trafolos = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("Trafolos");
            }
        }
        private Nullable<global::System.Boolean> _Trafolos;
    
        /// <summary>
        /// The long property name is also the literal passed to both reports in the setter, so the
        /// property, its two strings and the serialized member name must all change together.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMember()]
        public Nullable<global::System.Double> Aenderung_des_WR_eta_Eingangsspannung
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return _Aenderung_des_WR_eta_Eingangsspannung;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.ReportPropertyChanging("Aenderung_des_WR_eta_Eingangsspannung");
                this._Aenderung_des_WR_eta_Eingangsspannung = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("Aenderung_des_WR_eta_Eingangsspannung");
            }
        }
        private Nullable<global::System.Double> _Aenderung_des_WR_eta_Eingangsspannung;
    
        /// <summary>
        /// Typed as a nullable double, not Int32 like Anzahl_Einspeisephasen, so reading it as a
        /// count needs a conversion such as (int)Anzahl_DC_Eingaenge.Value, which throws when the
        /// value is null and truncates 3.7 to 3.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMember()]
        public Nullable<global::System.Double> Anzahl_DC_Eingaenge
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return _Anzahl_DC_Eingaenge;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.ReportPropertyChanging("Anzahl_DC_Eingaenge");
                this._Anzahl_DC_Eingaenge = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("Anzahl_DC_Eingaenge");
            }
        }
        private Nullable<global::System.Double> _Anzahl_DC_Eingaenge;
    
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMember()]
        public Nullable<global::System.Double> Anzahl_MPP_Tracker
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return _Anzahl_MPP_Tracker;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.ReportPropertyChanging("Anzahl_MPP_Tracker");
                this._Anzahl_MPP_Tracker = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("Anzahl_MPP_Tracker");
            }
        }
        private Nullable<global::System.Double> _Anzahl_MPP_Tracker;
    
        /// <summary>
        /// Multistring_maximaler_Strom_eingang and Multistring_maximale_Leistung_pro_Eingang are
        /// single values on the object; no code here combines them with Anzahl_DC_Eingaenge or
        /// checks them against Max_DC_Eingangsleistung.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMember()]
        public Nullable<global::System.Double> Multistring_maximaler_Strom_eingang
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return _Multistring_maximaler_Strom_eingang;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.ReportPropertyChanging("Multistring_maximaler_Strom_eingang");
                this._Multistring_maximaler_Strom_eingang = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("Multistring_maximaler_Strom_eingang");
            }
        }
        private Nullable<global::System.Double> _Multistring_maximaler_Strom_eingang;
    
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMember()]
        public Nullable<global::System.Double> Multistring_maximale_Leistung_pro_Eingang
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return _Multistring_maximale_Leistung_pro_Eingang;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.ReportPropertyChanging("Multistring_maximale_Leistung_pro_Eingang");
                this._Multistring_maximale_Leistung_pro_Eingang = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("Multistring_maximale_Leistung_pro_Eingang");
            }
        }
        private Nullable<global::System.Double> _Multistring_maximale_Leistung_pro_Eingang;
    
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMember()]
        public Nullable<global::System.Double> Max_DC_Eingangsleistung
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return _Max_DC_Eingangsleistung;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.ReportPropertyChanging("Max_DC_Eingangsleistung");
                this._Max_DC_Eingangsleistung = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("Max_DC_Eingangsleistung");
            }
        }
        private Nullable<global::System.Double> _Max_DC_Eingangsleistung;
    
        /// <summary>
        /// Follows the same three-state rule as Trafolos; GetValueOrDefault() reports null as
        /// false, so a record never given a value looks the same as one set to false unless
        /// HasValue is checked.
        /// </summary>
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMember()]
        public Nullable<global::System.Boolean> IstBeschaedigt
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return _IstBeschaedigt;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.ReportPropertyChanging("IstBeschaedigt");
                this._IstBeschaedigt = StructuralObject.SetValidValue(value);
                this.ReportPropertyChanged("IstBeschaedigt");
            }
        }
        /// <summary>
        /// DataContract serialization writes only the DataMember property, but the Serializable
        /// attribute lets binary formatters write this private field directly, so such
        /// deserialization fills it without running the setter or its change reports.
        /// </summary>
        private Nullable<global::System.Boolean> _IstBeschaedigt;
        #endregion
    
    }
    
}
