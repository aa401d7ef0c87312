/*
 * Domain event that carries only the code of an updated country.
 */
namespace QuareTix.MeteoSynModul
{
    public class CountryIsUpdated : IDomainEvent
    {
        public string CountryCode
        {
            get;
            set;
        }
    }
}
