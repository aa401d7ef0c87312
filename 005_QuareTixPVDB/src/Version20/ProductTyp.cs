// Entity classes of the 2.x product model (EDM QuareTix.DB.PV) that PVEntities and Product.v2.cs
// use; their generated code was absent.
using System.Data.Objects.DataClasses;
using System.Runtime.Serialization;

namespace QuareTix.PV.DB.Version20
{
    /// <summary>Product type of the 2.x model (PV module, inverter, ...).</summary>
    [EdmEntityType(NamespaceName = "QuareTix.DB.PV", Name = "ProductTyp")]
    [DataContract(IsReference = true, Namespace = "")]
    [global::System.Serializable()]
    public partial class ProductTyp : EntityObject
    {
        [EdmScalarProperty(EntityKeyProperty = true, IsNullable = false)]
        [DataMember()]
        public global::System.Guid ID
        {
            get { return _ID; }
            set
            {
                ReportPropertyChanging("ID");
                _ID = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("ID");
            }
        }
        private global::System.Guid _ID;
    }

    /// <summary>Version record of a 2.x product database.</summary>
    [EdmEntityType(NamespaceName = "QuareTix.DB.PV", Name = "PV_Version")]
    [DataContract(IsReference = true, Namespace = "")]
    [global::System.Serializable()]
    public partial class PV_Version : EntityObject
    {
        [EdmScalarProperty(EntityKeyProperty = true, IsNullable = false)]
        [DataMember()]
        public global::System.Guid ID
        {
            get { return _ID; }
            set
            {
                ReportPropertyChanging("ID");
                _ID = StructuralObject.SetValidValue(value);
                ReportPropertyChanged("ID");
            }
        }
        private global::System.Guid _ID;
    }
}
