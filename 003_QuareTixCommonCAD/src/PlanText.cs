/*
 * Text element placed in a rectangle that starts at OrtsVector and spans Dimension, on layer index
 * 1 with centre alignment and middle font type by default.
 */
#region

using System.Drawing;
using System.Runtime.Serialization;
using System.Windows.Forms;
using SlimDX;

#endregion

namespace QuareTix.Common.CAD {
    [DataContract(IsReference = true, Namespace = "")]
    public class PlanText : PlanElement {
        [DataMember] public Vector2 Dimension = new Vector2();
        [DataMember] public string Text = string.Empty;
        [DataMember] public PlanTextAlignTypes TextAlign = PlanTextAlignTypes.CenterAlign;
        /// <summary>
        /// Not a DataMember, so the font is not part of the serialized form.
        /// </summary>
        public Font TextFont = new Font("Tahoma", 6);

        public PlanText(Vector2 ortsVector, Vector2 dimension)
                : base(ortsVector) {
            Dimension = dimension;
            Layer = new LayerList()[1];
            PlanFontType = PlanFontTypes.Middle;
        }

        public Vector2 Center {
            get { return OrtsVector + (Dimension/2); }
        }

        [DataMember]
        public PlanFontTypes PlanFontType { get; set; }

        /// <summary>
        /// E.g. OrtsVector (2,3) and Dimension (10,4) give a box from (2,3) to (12,7) and a Center
        /// of (7,5).
        /// </summary>
        public override BoundingBox Box() {
            return BoundingBox.FromPoints(new[] {new Vector3(OrtsVector, 0), new Vector3(OrtsVector + Dimension, 0)});
        }
    }
}
