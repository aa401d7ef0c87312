/*
 * Circle described by its corner position OrtsVector and extent Dimension, placed on layer index
 * 3.
 */
#region

using System.Runtime.Serialization;
using System.Windows.Forms;
using QuareTix.Common.CAD.Properties;
using SlimDX;

#endregion

namespace QuareTix.Common.CAD {
    [DataContract(IsReference = true, Namespace = "")]
    public class PlanCircle : PlanElement {
        [DataMember] public Vector2 Dimension;

        public PlanCircle(Vector2 ortsVector, Vector2 dimension)
                : base(ortsVector) {
            Dimension = dimension;
            Layer = new LayerList()[3];
        }

        public Vector2 Center {
            get { return OrtsVector + (Dimension/2); }
        }

        public float Radius {
            // Uses only Dimension.X, so e.g. Dimension (8,6) gives radius 4 while Center is
            // OrtsVector plus (4,3).
            get { return Dimension.X/2; }
        }

        /// <summary>
        /// Built from the single far corner, so Minimum and Maximum coincide.
        /// </summary>
        public override BoundingBox Box() {
            return BoundingBox.FromPoints(new[] {new Vector3(OrtsVector + (Dimension), 0)});
        }
    }
}
