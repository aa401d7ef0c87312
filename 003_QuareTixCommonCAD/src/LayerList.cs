/*
 * Supplies five plan layers by index from one static list shared by every instance, so repeated
 * new LayerList()[i] calls return the same PlanLayer object, named from the resource strings.
 */
#region

using System.Collections.Generic;
using System.Runtime.Serialization;
using QuareTix.Common.CAD.Properties;

#endregion

namespace QuareTix.Common.CAD {
    [DataContract(IsReference = true, Namespace = "")]
    public class LayerList {
        private static readonly List<PlanLayer> planLayerList = new List<PlanLayer>();

        /// <summary>
        /// Builds new layer objects with fresh Ids; elements that already hold a layer keep the old
        /// object.
        /// </summary>
        public void Retranslate() {
            planLayerList.Clear();
            FillList();
        }

        private void FillList() {
            // Only fills when empty, so extra instances add no duplicates.
            if (planLayerList.Count == 0) {
                planLayerList.Add(new PlanLayer {Name = Resources.RS_Blocks});
                planLayerList.Add(new PlanLayer {Name = Resources.RS_Beschriftung});
                planLayerList.Add(new PlanLayer {Name = Resources.RS_Zeichnungsrahmen});
                planLayerList.Add(new PlanLayer {Name = Resources.RS_Leitungen});
                planLayerList.Add(new PlanLayer {Name = Resources.RS_Legende});
            }
        }

        public LayerList() {
            FillList();
        }

        public PlanLayer this[int index] {
            get { return planLayerList[index]; }
        }
    }
}
