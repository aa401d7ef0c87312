/*
 * Contracts and plain data for the About and registration dialog, split into presenter and view.
 * IInfoPresenter gives the dialog the texts, images, paths and license state it reads, plus the
 * actions Activate, ChangeRegistration and DeleteRegistration. IInfoView only receives a filled
 * LicenseInfo through SetRegistrationValues. LicenseInfo and ProgrammFileInfo carry their values
 * mostly as ready-made strings.
 */
using System.Collections.Generic;
using System.Drawing;

namespace QuareTix.Common
{
    /// <summary>Data and actions behind the About / registration dialog.</summary>
    public interface IInfoPresenter
    {
        /// <summary>
        /// ActiveTab and HasLicenseAgreement are the only presenter members with setters, so they
        /// are the only state the dialog can write back; everything else is read-only to it.
        /// </summary>
        int ActiveTab { get; set; }
        LicenseInfo RegistrationInfo { get; }
        bool HasLicenseAgreement { get; set; }
        bool HasKopierschutz { get; }
        ICompany CompanyInfo { get; }
        string ProgrammNameVersionRelease { get; }
        string ProductName { get; }
        Bitmap AppIcon { get; }
        string CopyRightOtherModules { get; }
        string ImageCompanyPath { get; }
        string LicensePath { get; }
        List<ProgrammFileInfo> FileList();
        void Activate();
        void ChangeRegistration();
        void DeleteRegistration();
    }

    /// <summary>The About / registration dialog as its presenter sees it.</summary>
    public interface IInfoView
    {
        /// <summary>
        /// The whole registration state arrives in one object rather than field by field.
        /// </summary>
        void SetRegistrationValues(LicenseInfo licenseInfo);
    }

    /// <summary>Registration state shown in the About dialog.</summary>
    public class LicenseInfo
    {
        /// <summary>
        /// Unlike the other text fields, which are single strings, this one is a list of lines.
        /// </summary>
        public List<string> DelphiRegistrationText { get; set; }
        public string LicenseName { get; set; }
        public string Organization { get; set; }
        public string Name { get; set; }
        public string SerialNumber { get; set; }
        public string IsActivatedText { get; set; }
        public string ValidToText { get; set; }
        public bool IsNetworkVersion { get; set; }
        public bool IsTrail { get; set; }
        public bool IsActivated { get; set; }
    }

    /// <summary>One row of the About dialog's file list.</summary>
    public class ProgrammFileInfo
    {
        /// <summary>
        /// All three values are strings, so the version and the date reach the row already
        /// formatted as text.
        /// </summary>
        public string Name { get; set; }
        public string Version { get; set; }
        public string ChangedDate { get; set; }
    }
}
