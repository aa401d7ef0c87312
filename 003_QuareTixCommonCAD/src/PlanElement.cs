/*
 * Base element of a plan: a position (OrtsVector), a layer, colours and four port lists,
 * serialized by DataContract with the KnownType subclasses so a base-typed reference can carry any
 * of them. Size queries go through the virtual Box, so Height and Width follow each subclass's
 * override.
 */
#region

using System;
using System.Collections.Generic;
using System.Drawing;
using System.Runtime.Serialization;
using System.Windows.Forms;
using QuareTix.Common.CAD.Properties;
using SlimDX;

#endregion

namespace QuareTix.Common.CAD {
    [DataContract(IsReference = true, Namespace = "")]
    [KnownType(typeof(PlanText))]
    [KnownType(typeof(PlanCircle))]
    [KnownType(typeof(PlanPolygon))]
    [KnownType(typeof(PlanBlock))]
    public class PlanElement {
        [DataMember] public string Bezeichnung;
        [DataMember] public List<Vector2> BottomPorts = new List<Vector2>();
        [DataMember] public Color FillColor = Color.White;
        [DataMember] public Guid Id = Guid.NewGuid();
        /// <summary>
        /// Every element starts on the shared layer at index 0; subclasses may reassign it in their
        /// constructors.
        /// </summary>
        [DataMember] public PlanLayer Layer = new LayerList()[0];
        [DataMember] public List<Vector2> LeftPorts = new List<Vector2>();
        [DataMember] public Color LineColor = Color.Black;
        [DataMember] public Vector2 OrtsVector;
        [DataMember] public List<Vector2> RightPorts = new List<Vector2>();
        [DataMember] public List<Vector2> TopPorts = new List<Vector2>();

        public PlanElement(Vector2 ortsVector) {
            OrtsVector = ortsVector;
        }

        public PlanElement() {
        }

        public virtual BoundingBox Box() {
            // The default box runs from the origin to OrtsVector, so OrtsVector (4,3) gives width
            // 4 and height 3.
            return new BoundingBox(new Vector3(0f, 0f, 0f), new Vector3(OrtsVector, 0f));
        }

        public float Height() {
            BoundingBox box = Box();
            return box.Maximum.Y - box.Minimum.Y;
        }

        public float Width() {
            BoundingBox box = Box();
            return box.Maximum.X - box.Minimum.X;
        }
    }
}
