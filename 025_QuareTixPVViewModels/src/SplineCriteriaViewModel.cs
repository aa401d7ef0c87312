
namespace QuareTix.PV.ViewModels
{
    /// <summary>
    /// ViewModel to control SplineCriteria-Dialog-Owner
    /// </summary>
    public class SplineCriteriaViewModel : ObservableObject
    {
        /// <summary>Are values based on free modul area</summary>
        public bool BruttoArea
        {
            // None of these setters raise change notifications even though the class derives from
            // ObservableObject, so all values must be set before the dialog binds.
            get { return this.bruttoArea; }
            set { this.bruttoArea = value; }
        }
        bool bruttoArea;
        /// <summary>The diagram title</summary>
        public string DiagrammTitle
        {
            get { return this.diagrammTitle; }
            set { this.diagrammTitle = value; }
        }
        string diagrammTitle;

        /// <summary>Irridation [W/m^2]</summary>
        public double Irridation
        {
            get { return this.irridation; }
            set { this.irridation = value; }
        }
        double irridation;

        /// <summary>Irridation on totally free modul area [W/m^2]</summary>
        public double IrridationFree
        {
            get { return this.irridationFree; }
            set { this.irridationFree = value; }
        }
        double irridationFree;

        /// <summary>Are values based on a constanr irridation</summary>
        public bool IsConstIridation
        {
            get { return this.constIrridation; }
            set { this.constIrridation = value; }
        }
        bool constIrridation;

        /// <summary>Are values based on a constant temperature</summary>
        public bool IsConstTemperature
        {
            get { return this.constTemperature; }
            set { this.constTemperature = value; }
        }
        bool constTemperature;

        /// <summary>Are values on free irridation and modul temperature</summary>
        public bool IsFreeValue
        {
            get { return this.isFree; }
            set { this.isFree = value; }
        }
        bool isFree;

        /// <summary>Temperature [grad Celsius]</summary>
        public double Temperature
        {
            get { return this.temperature; }
            set { this.temperature = value; }
        }
        double temperature;
        /// <summary>Temperature on totally free modul area [grad Celsius]</summary>
        public double TemperatureFree
        {
            get { return this.temperatureFree; }
            set { this.temperatureFree = value; }
        }
        double temperatureFree;

        /// <summary>The x-axis title</summary>
        public string XAxisTitle
        {
            get { return this.xAxisTitle; }
            set { this.xAxisTitle = value; }
        }
        string xAxisTitle;
        /// <summary>The y-axis title</summary>
        public string YAxisTitle
        {
            get { return this.yAxisTitle; }
            set { this.yAxisTitle = value; }
        }
        string yAxisTitle;

    }
}
