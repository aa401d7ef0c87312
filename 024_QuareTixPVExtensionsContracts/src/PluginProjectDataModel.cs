namespace QuareTix.PV.Extensions.Contracts
{
    /// <summary>
    /// Project data handed between the host and an add-in's <see cref="IMenueExtender.OnClick"/>:
    /// the host fills the directories, the add-in fills the project fields and sets Result to 1
    /// when the host should take them over.
    /// </summary>
    public class PluginProjectDataModel
    {
        public string UserDirectory { get; set; }

        public string ClimateDirectory { get; set; }

        public string ProjectFileName { get; set; }

        public string ClientAdressCity { get; set; }

        public string ClientAdressZipCode { get; set; }

        public string ClientAdressRoadAndNumber { get; set; }

        public string ClientCountry { get; set; }

        public string SystemAdressCity { get; set; }

        public string SystemAdressZipCode { get; set; }

        public string SystemAdressRoadAndNumber { get; set; }

        public string SystemCountry { get; set; }

        public string Comment { get; set; }

        public string FirstName { get; set; }

        public string LastName { get; set; }

        public string EMail { get; set; }

        public string Telephone { get; set; }

        public string ProjectTitle { get; set; }

        public string OfferingNumber { get; set; }

        public string ClimateDataFile { get; set; }

        public string PvLocation { get; set; }

        public int Result { get; set; }

        public int Azimut { get; set; }

        public int Inclination { get; set; }

        public int NumberOfModule { get; set; }
    }
}
