/*
 * Named layer with its own Guid; a new layer starts with the name "0" and a fresh Id until the
 * caller sets Name.
 */
#region

using System;
using System.Runtime.Serialization;
using System.Windows.Forms;

#endregion

namespace QuareTix.Common.CAD {
    [DataContract(IsReference = true, Namespace = "")]
    public class PlanLayer {
        public PlanLayer() {
            Name = "0";
            Id = Guid.NewGuid();
        }

        [DataMember]
        public Guid Id { get; set; }
        [DataMember]
        public string Name { get; set; }
    }
}
