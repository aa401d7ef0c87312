// Stand-in for SlimDX.Vector3 (SlimDX is not served by any registry): a 3-D float vector with the
// members that 003 and 011 call. Written from their calls.
using System;

namespace SlimDX {
	[Serializable]
	public struct Vector3 {
		public float X;
		public float Y;
		public float Z;

		public Vector3(float x, float y, float z) {
			X = x;
			Y = y;
			Z = z;
		}

		public Vector3(Vector2 value, float z) : this(value.X, value.Y, z) {
		}

		public static Vector3 operator +(Vector3 left, Vector3 right) {
			return new Vector3(left.X + right.X, left.Y + right.Y, left.Z + right.Z);
		}

		public static Vector3 operator -(Vector3 left, Vector3 right) {
			return new Vector3(left.X - right.X, left.Y - right.Y, left.Z - right.Z);
		}

		public static Vector3 Minimize(Vector3 a, Vector3 b) {
			return new Vector3(Math.Min(a.X, b.X), Math.Min(a.Y, b.Y), Math.Min(a.Z, b.Z));
		}

		public static Vector3 Maximize(Vector3 a, Vector3 b) {
			return new Vector3(Math.Max(a.X, b.X), Math.Max(a.Y, b.Y), Math.Max(a.Z, b.Z));
		}

		public override string ToString() {
			return string.Format("X:{0} Y:{1} Z:{2}", X, Y, Z);
		}
	}
}
