// Stand-in for SlimDX.BoundingBox (SlimDX is not served by any registry): an axis-aligned box with
// public fields Minimum and Maximum (011 assigns bb.Minimum.X), Merge and FromPoints.
using System;

namespace SlimDX {
	[Serializable]
	public struct BoundingBox {
		public Vector3 Minimum;
		public Vector3 Maximum;

		public BoundingBox(Vector3 minimum, Vector3 maximum) {
			Minimum = minimum;
			Maximum = maximum;
		}

		public static BoundingBox Merge(BoundingBox box1, BoundingBox box2) {
			return new BoundingBox(Vector3.Minimize(box1.Minimum, box2.Minimum), Vector3.Maximize(box1.Maximum, box2.Maximum));
		}

		public static BoundingBox FromPoints(Vector3[] points) {
			if (points == null || points.Length == 0)
				throw new ArgumentNullException("points");
			Vector3 min = points[0];
			Vector3 max = points[0];
			foreach (Vector3 point in points) {
				min = Vector3.Minimize(min, point);
				max = Vector3.Maximize(max, point);
			}
			return new BoundingBox(min, max);
		}
	}
}
