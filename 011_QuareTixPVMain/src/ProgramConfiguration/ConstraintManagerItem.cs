/*
 * Holds one set of access constraints: lists of allowed and forbidden company and product GUIDs,
 * disabled GUI ID strings, and a product type GUID.
 */
using System;
using System.Collections.Generic;
using QuareTix.PV.Contracts;

namespace QuareTix.PV.Main.ProgramConfiguration
{
    public class ConstraintManagerItem : IConstraintManagerItem
    {
        #region fields
        /// <summary>
        /// The lists are readonly and created in the constructor, so they are never null. The
        /// properties hand out these same instances, which callers fill or change in place.
        /// </summary>
        readonly List<Guid> m_AllowedCompanyList;
        readonly List<Guid> m_AllowedProductsList;
        readonly List<string> m_DisabledGuiIDList;
        readonly List<Guid> m_ForbiddenCompanyList;
        readonly List<Guid> m_ForbiddenProductsList;
        Guid m_ProductType;
    
        #endregion
        #region properties
        public List<Guid> AllowedCompanyList
        {
            get { return m_AllowedCompanyList; }
        }

        public List<Guid> AllowedProductsList
        {
            get { return m_AllowedProductsList; }
        }

        public List<string> DisabledGuiIDList
        {
            get { return m_DisabledGuiIDList; }
        }

        public List<Guid> ForbiddenCompanyList
        {
            get { return m_ForbiddenCompanyList; }
        }

        public List<Guid> ForbiddenProductsList
        {
            get { return m_ForbiddenProductsList; }
        }

        /// <summary>
        /// The only member that can be replaced. It defaults to Guid.Empty until it is set.
        /// </summary>
        public Guid ProductType
        {
            get { return m_ProductType; }
            set { m_ProductType = value; }
        }

        #endregion
        #region constructor
        public ConstraintManagerItem()
        {
            this.m_AllowedCompanyList = new List<Guid>();
            this.m_AllowedProductsList = new List<Guid>();
            this.m_DisabledGuiIDList = new List<string>();
            this.m_ForbiddenCompanyList = new List<Guid>();
            this.m_ForbiddenProductsList = new List<Guid>();
        }
        #endregion
    }
}
