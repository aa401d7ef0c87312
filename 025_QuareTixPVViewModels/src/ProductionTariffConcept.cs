/*
 * Defines how production is tariffed and serializes it by data contract with an empty namespace.
 */
using System.Runtime.Serialization;

namespace QuareTix.PV.ViewModels
{
    [DataContract(Name = "ProductionTariffConcept", Namespace = "")]
    public enum ProductionTariffConcept
    {
        /// <summary>
        /// Members serialize by name, so renaming one changes stored values.
        /// </summary>
        [EnumMember]
        FeedIn, 
        [EnumMember]
        Consumption, 
        [EnumMember]
        Generation
    }
}
