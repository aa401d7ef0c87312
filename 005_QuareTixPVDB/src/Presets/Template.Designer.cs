namespace Presets
{
    using System;

    internal class Template
    {
        private Guid id;
        private string name;
        private Guid parentId;
        private Guid sourceId;
        private string description;
        private DateTime updatedAt;
        private bool isUserDefined;

        public Guid GetId()
        {
            return id;
        }

        public void SetId(Guid value)
        {
            id = value;
        }

        public string Name
        {
            get { return name; }
            set { name = value; }
        }

        public Guid GetParentId()
        {
            return parentId;
        }

        public void SetParentId(Guid value)
        {
            parentId = value;
        }

        public Guid GetSourceId()
        {
            return sourceId;
        }

        public void SetSourceId(Guid value)
        {
            sourceId = value;
        }

        public string GetDescription()
        {
            return description;
        }

        public void SetDescription(string value)
        {
            description = value;
        }

        public DateTime UpdatedAt
        {
            get { return updatedAt; }
            set { updatedAt = value; }
        }

        public bool IsUserDefined
        {
            get { return isUserDefined; }
            set { isUserDefined = value; }
        }
    }
}
