/*
 * Base for product services that share one data context: the constructor resolves an
 * IMainModuleContext from the IoC factory, and the repositories, queries and saves below all go
 * through it. GetDBBasicDataViewModel reads a product into a view model that holds name-sorted
 * companies and the certificates split into selected and available sets.
 * SetEntityValuesFromViewModel writes such a view model back and rebuilds the product's
 * certificate links. Changes stay in the context until SaveAllChangesInContext is called, and
 * Dispose releases the context if it is disposable.
 */
using System;
using System.Collections.Generic;
using QuareTix.PV.Contracts;
using System.Reflection;
using System.Collections.Concurrent;
using QuareTix.PV.Contracts.Model;
using System.Collections.ObjectModel;
using QuareTix.PV.IoC;
using QuareTix.PV.DB;
using System.Linq.Expressions;
using QuareTix.PV.ViewModels;
using System.Linq;
using System.Security.Cryptography;
using AutoMapper;
using System.Data.Objects;
using System.Data;
using MemberExpression = System.Linq.Expressions.MemberExpression;
using System.Data.Objects.DataClasses;

namespace QuareTix.PV.Calculation
{
    public abstract class ProductService : IDisposable
    {
        protected List<string> IncludesDictionary;

        private Product _productFromProjectFile;
        public Product ProductFromProjectFile
        {
            get
            {
                    return _productFromProjectFile;
            }
            // Attaching puts the product under the context's change tracking, so Context must
            // already be set and must be an ObjectContext, or the cast throws.
            set
            {
                _productFromProjectFile = value;
                ((System.Data.Objects.ObjectContext)this.Context).Attach(value);
            }
        }
        private IMainModuleContext _Context;

        public IMainModuleContext Context
        {
            get { return _Context; }
            set { _Context = value; }
        }
        
        protected ProductService()
        {
            IncludesDictionary = new List<string>();
            Context = IoCFactory.Resolve<IMainModuleContext>();
        }

        /// <summary>
        /// Builds ID/name pairs for all companies, ordered by name, as a bindable collection.
        /// </summary>
        public ObservableCollection<KeyValuePair<Guid, string>> GetAvailableCompanies()
        {
            ObservableCollection<KeyValuePair<Guid, string>> result = new ObservableCollection<KeyValuePair<Guid, string>>();
            GenericRepository<Company> repository = new GenericRepository<Company>(Context);
            IOrderedEnumerable<Company> companyList = repository.GetAll().OrderBy(a => a.Name);
            foreach (var item in companyList)
            {
                result.Add(new KeyValuePair<Guid, string>(item.ID,item.Name));
            }
            return result;
        }

        /// <summary>
        /// Returns the member name from a lambda such as a =&gt; a.Name; a Convert node, which
        /// appears when a value-type member is boxed to object, is unwrapped first.
        /// </summary>
        public string RefName<T>(Expression<Func<T, object>> path)
        {
            if (path == null)
            {
                throw new ArgumentNullException("path");
            }
            MemberExpression memberExpression = path.Body as MemberExpression;
            if (memberExpression == null && path.Body.NodeType == ExpressionType.Convert)
            {
                memberExpression = ((UnaryExpression)path.Body).Operand as MemberExpression;
            }
            // Rejects anything that is not a member accessed directly on the lambda parameter. For
            // example, a => a.Company.Name fails because its inner expression is another member
            // access, not the parameter.
            if (memberExpression == null || !memberExpression.Member.DeclaringType.IsAssignableFrom(typeof(T)) ||
                memberExpression.Expression.NodeType != ExpressionType.Parameter)
            {
                throw new ArgumentException("Property path expression is not valid.");
            }
            return memberExpression.Member.Name;
        }

        public void SaveAllChangesInContext()
        {
            Context.SaveChanges();
        }

        public void Dispose()
        {
            IDisposable disposableContext = Context as IDisposable;
            if (disposableContext != null)
            {
                disposableContext.Dispose();
            }
        }

        public DBBasicDataViewModel GetDBBasicDataViewModel(Product product)
        {
            GenericRepository<Company> companyRepository = new GenericRepository<Company>(Context);
            IOrderedEnumerable<Company> companies = companyRepository.GetAll().OrderBy(a => a.Name);

            GenericRepository<Certificate> certificateRepository = new GenericRepository<Certificate>(Context);
            IEnumerable<Certificate> certificates = certificateRepository.GetAll();

            DBBasicDataViewModel vm;
            vm =  new DBBasicDataViewModel()
            {
                AvailableCompanies = new ObservableCollection<KeyValuePair<Guid, string>>()
            };
            vm.UpdatedAt = product.UpdatedAt;
            // Contains compares both ID and name, so an identical pair is added only once.
            foreach (var item in companies)
            {
                KeyValuePair<Guid, string> comp = new KeyValuePair<Guid, string>(item.ID, item.Name);
                if (!vm.AvailableCompanies.Contains(comp))
                {
                    vm.AvailableCompanies.Add(comp);
                }
            }

            vm.SelectedCertificates = new Dictionary<Guid, string>();
            // Loads the certificate links from the store before they are enumerated.
            product.ProductCertificates.Load();
            foreach (var item in product.ProductCertificates)
            {
                object e;
                System.Data.Objects.ObjectContext l = (System.Data.Objects.ObjectContext)this.Context;
                // Each linked certificate is looked up in the context by its reference key; a link
                // whose certificate is not found is skipped.
                l.TryGetObjectByKey(item.CertificatesReference.EntityKey, out e);

                Certificate certificate = e as Certificate;
                if (certificate != null && !vm.SelectedCertificates.ContainsKey(certificate.ID))
                {
                    vm.SelectedCertificates.Add(certificate.ID, certificate.Description);    
                }
            }

            // Available certificates are those whose IDs are not already selected, ordered by
            // description. This keeps a certificate from appearing in both dictionaries.
            certificates = certificates.Where(ct => !vm.SelectedCertificates.ContainsKey(ct.ID)).Select(a=>a).OrderBy(a => a.Description);
            vm.AvailableCertificates = new Dictionary<Guid, string>();

            foreach (var item in certificates)
            {
                if (!vm.AvailableCertificates.ContainsKey(item.ID)) {
                    vm.AvailableCertificates.Add(item.ID, item.Description);
                }
            }
            vm.CompanyID = product.Company.ID;

            Mapper.CreateMap<Product, DBBasicDataViewModel>();
            // AutoMapper copies same-named properties from product onto the vm instance already
            // filled above.
            var obj = Mapper.Map<Product, DBBasicDataViewModel>(product, vm);
            // ReadOnly is set after the mapping, so this value wins; a product that is not
            // user-defined is read-only, and a null IsUserDefined throws.
            vm.ReadOnly = !(product.IsUserDefined.Value);
            return vm;

        }

        protected List<ProductFieldInfo> GetFieldInfoForType(Type productType)
        {
            // If the type lacks this attribute, attribute is null and GetFieldInfo throws.
            AlsavexProduct3Attribute attribute = (AlsavexProduct3Attribute)Attribute.GetCustomAttribute(productType, typeof(AlsavexProduct3Attribute));
            return attribute.GetFieldInfo();
        }
        
        protected void SetEntityValuesFromViewModel(Product product, DBBasicDataViewModel dbBasicDataViewModel)
        {
                GenericRepository<Company> companyRepository = new GenericRepository<Company>(Context);
                Mapper.CreateMap<DBBasicDataViewModel, Product>();
                // The mapping writes into the passed product. The company is replaced only when
                // the chosen ID differs, and it becomes null if no company has that ID.
                product = Mapper.Map<DBBasicDataViewModel,Product>(dbBasicDataViewModel, product);
                if (!product.Company.ID.Equals(dbBasicDataViewModel.companyID))
                    product.Company = companyRepository.GetAll().FirstOrDefault(x => x.ID.Equals(dbBasicDataViewModel.companyID));

                GenericRepository<Certificate> certificateRepository = new GenericRepository<Certificate>(Context);
                IEnumerable<Certificate> certificates = certificateRepository.GetAll();

                GenericRepository<ProductCertificate> productCertificateRepository = new GenericRepository<ProductCertificate>(Context);

                // erase existing product certificate mappings
                foreach (var item in product.ProductCertificates.ToArray())
                {
                    // ToArray takes a snapshot, so removing links does not change the collection
                    // while it is being enumerated.
                    productCertificateRepository.Remove(item);
                }

                // New links are built only for stored certificates whose IDs were selected;
                // selected IDs with no matching certificate are ignored.
                IEnumerable<Certificate> selectedCertificates = certificates.Where(c =>
                    dbBasicDataViewModel.SelectedCertificates.ContainsKey(c.ID));

                foreach (var item in selectedCertificates)
                {
                    ProductCertificate productCertificate = ProductCertificate.CreateProductCertificate(Guid.NewGuid(), DateTime.Now);
                    productCertificate.Certificates = item;
                    product.ProductCertificates.Add(productCertificate);
                }
                // The update stamp is written only when the context reports the product as
                // modified, for example after the mapping changed a field.
                if (product.EntityState == EntityState.Modified)
                {
                    product.UpdatedAt = DateTime.Now;
                    product.UpdatedBy = System.Environment.UserName;
                }
        }
    }
}
