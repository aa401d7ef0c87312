/*
 * Groups child elements into one element whose children are positioned relative to the block's
 * OrtsVector. Port positions and the bounding box are both derived by offsetting child or port
 * coordinates by that vector.
 */
#region

using System.Collections.Generic;
using System.Linq;
using System.Runtime.Serialization;
using System.Windows.Forms;
using SlimDX;

#endregion

namespace QuareTix.Common.CAD {
    [DataContract(IsReference = true, Namespace = "")]
    public class PlanBlock : PlanElement {
        [DataMember] public string BlockName;
        [DataMember] public List<PlanElement> PlanElements = new List<PlanElement>();

        public PlanBlock() {
        }

        public PlanBlock(Vector2 ortsVector)
                : base(ortsVector) {
            Layer = new LayerList()[0];
        }

        /// <summary>
        /// Each Moved property returns a new list of the stored ports shifted by OrtsVector;
        /// editing that list leaves the stored ports unchanged.
        /// </summary>
        public List<Vector2> MovedBottomPorts {
            get { return BottomPorts.Select(vector => (vector + OrtsVector)).ToList(); }
        }

        public List<Vector2> MovedLeftPorts {
            get { return LeftPorts.Select(vector => (vector + OrtsVector)).ToList(); }
        }

        public List<Vector2> MovedRightPorts {
            get { return RightPorts.Select(vector => (vector + OrtsVector)).ToList(); }
        }

        public List<Vector2> MovedTopPorts {
            get { return TopPorts.Select(vector => (vector + OrtsVector)).ToList(); }
        }

        /// <summary>
        /// Starts from the base box (origin to OrtsVector) and grows it to each child's Maximum
        /// plus OrtsVector; e.g. OrtsVector (10,5) and a child maximum (3,4) extend the box to
        /// (13,9).
        /// </summary>
        public override BoundingBox Box() {
            BoundingBox mergeBox = base.Box();

            foreach (PlanElement planElement  in PlanElements) {
                BoundingBox internalBox = planElement.Box();
                mergeBox = BoundingBox.Merge(mergeBox,
                                             new BoundingBox(new Vector3(0, 0, 0),
                                                             (internalBox.Maximum + new Vector3(OrtsVector, 0))
                                                             ));
            }
            return mergeBox;
        }
    }
}
