/*
 * Presents one company's basic data to a view, with certificates that can be added or removed
 * through assignable commands and delegates. The class derives from ObservableObject. Only
 * CompanyID, ReadOnly and Name raise change notifications when set, so bindings to the other
 * properties do not refresh when those values change.
 */
using System;
using System.Collections.Generic;
using System.Windows.Input;
using QuareTix.PV.ViewModels;
using System.Collections.ObjectModel;

namespace QuareTix.PV.ViewModels
{
    public class DBBasicDataViewModel : ObservableObject
    {
        public DBBasicDataViewModel()
        {
        }

        /// <summary>
        /// This field is public. Writing it directly bypasses the CompanyID setter and raises no
        /// notification.
        /// </summary>
        public Guid companyID;
        public Guid CompanyID
        {
            get
            {
                return companyID;
            }
            set
            {
                companyID = value;
                // The expression-lambda form names the property for the notification. The name
                // therefore stays correct if the property is renamed.
                RaisePropertyChanged(() => this.CompanyID);
            }
        }



        bool _readOnly;

        public bool ReadOnly
        {
            get
            {
                return _readOnly;
            }
            set
            {
                _readOnly = value;
                RaisePropertyChanged(() => this.ReadOnly);
            }
        }

        string _name;
        public string Name
        {
            get
            {
                return _name;
            }
            set
            {
                _name = value;
                RaisePropertyChanged(() => this.Name);
            }
        }
        public string CompanyName { get; set; }
        /// <summary>
        /// The constructor initializes none of these collections, so they are null until a caller
        /// assigns them. Only AvailableCompanies is an ObservableCollection and reports item
        /// additions and removals to bindings. The dictionaries report none.
        /// </summary>
        public ObservableCollection<KeyValuePair<Guid, string>> AvailableCompanies { get; set; }
        public Dictionary<Guid, string> AvailableCertificates { get; set; }
        public Dictionary<Guid, string> SelectedCertificates { get; set; }

        public bool Discontinued { get; set; }
        public Guid ID { get; set; }
        public DateTime UpdatedAt { get; set; }
        public string Description { get; set; }
        public ICommand AddCertificationCommand { get; set; }
        /// <summary>
        /// These are held beside the matching ICommand properties and assigned separately. Setting
        /// one does not set the other.
        /// </summary>
        public ActionDelegate AddCertificationDelegate { get; set; }
        public ActionDelegate RemoveCertificationDelegate { get; set; }
        public ICommand RemoveCertificationCommand { get; set; }
        public ICommand NewCompanyCommand { get; set; }
    }
}
