namespace QuareTix.MeteoSynModul
{
    /// <summary>
    /// Class for exchanging data of the initial Steps of the applicaion start (Appistart)
    /// </summary>
    public class SplashMessage : IDomainEvent
    {
        /// <summary>
        /// Text for an application start step; set freely, no validation.
        /// </summary>
        public string Message
        {
            get;
            set;
        }
    }
}
