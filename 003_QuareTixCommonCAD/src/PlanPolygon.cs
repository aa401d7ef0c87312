/*
 * Polyline or polygon element whose vertices are copied into its own list on construction, drawn
 * as a solid line on layer index 3 by default.
 */
#region

using System.Collections.Generic;
using System.Runtime.Serialization;
using System.Windows.Forms;
using QuareTix.Common.CAD.Properties;
using SlimDX;

#endregion

namespace QuareTix.Common.CAD {
    [DataContract(IsReference = true, Namespace = "")]
    public class PlanPolygon : PlanElement {
        [DataMember] public PlanLineTypes PlanLineType;
        [DataMember] public List<Vector2> Polygon;

        public PlanPolygon(Vector2 ortsVector, IEnumerable<Vector2> polygon)
                : base(
                ortsVector) {
            Polygon = new List<Vector2>();
            Polygon.AddRange(polygon);
            PlanLineType = PlanLineTypes.SolidLine;
            Layer = new LayerList()[3];
        }

        /// <summary>
        /// Spans the vertices alone and ignores OrtsVector, so moving the element by its position
        /// leaves this box unchanged, while scaling, which multiplies the vertices, changes it.
        /// </summary>
        public override BoundingBox Box() {
            var vectors = new List<Vector3>();

            foreach (Vector2 vector2  in Polygon) {
                vectors.Add(new Vector3(vector2, 0));
            }
            return BoundingBox.FromPoints(vectors.ToArray());
        }
    }
}
