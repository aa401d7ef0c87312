using System;
using System.CodeDom.Compiler;
using System.ComponentModel;
using System.Diagnostics;
using System.Xml.Serialization;
using System.Xml.Schema;
using System.Runtime.CompilerServices;

namespace QuareTix.PV.Serialization
{
    [GeneratedCode("xsd", "2.0.50727.3038")]
    [Serializable]
    [DebuggerStepThrough]
    [DesignerCategory("code")]
    public class AbstandType
    {
        
        private string linksField;

        private string rechtsField;

        private string untenField;

        private string obenField;

        private string flag_ArtField;

        public string Links
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return linksField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                linksField = value;
            }
        }

        public string Rechts
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return rechtsField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                rechtsField = value;
            }
        }

        public string Unten
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return untenField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                untenField = value;
            }
        }

        public string Oben
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return obenField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                obenField = value;
            }
        }

        public string Flag_Art
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return flag_ArtField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                flag_ArtField = value;
            }
        }
    }
}
