/*
 * Extends Product with the features of a system template: twelve independent boolean flags and
 * four strings for a feature text, a second name, a logo and a class name. Every member is
 * virtual, as NHibernate's lazy-loading proxies require, so a template loaded as a proxy can
 * intercept each access.
 */
using System;
using System.Runtime.InteropServices;

namespace QuareTix.Database.Model.Common
{
    /// <summary>
    /// A system template (table Common_SystemTemplates); the flags are the features that
    /// SystemTemplateRepository filters by.
    /// </summary>
    [Serializable]
    [ComVisible(true)]
    public class SystemTemplate : Product
    {
        public virtual bool Trinkwarmwasser { get; set; }
        public virtual bool Heizung { get; set; }
        public virtual bool Schwimmbad { get; set; }
        public virtual bool Prozesswaerme { get; set; }
        public virtual bool Nahwaerme { get; set; }
        public virtual bool Pufferspeicher { get; set; }
        public virtual bool Luftkollektor { get; set; }
        public virtual bool Kuehlung { get; set; }
        public virtual bool Kombispeicher { get; set; }
        public virtual bool Grossanlage { get; set; }
        public virtual bool Waermepumpenanlage { get; set; }
        public virtual bool Paket { get; set; }
        public virtual string TemplateFeature { get; set; }
        public virtual string NameTSOL5_0 { get; set; }
        public virtual string CompanyLogo { get; set; }
        public virtual string DataAllgClassname { get; set; }
    }
}
