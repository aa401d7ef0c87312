// Stand-in for SlimDX.Vector2 (SlimDX is not served by any registry): a 2-D float vector with the
// members that 003 and 011 call. Written from their calls.
using System;

namespace SlimDX {
	[Serializable]
	public struct Vector2 {
		public float X;
		public float Y;

		public Vector2(float value) {
			X = value;
			Y = value;
		}

		public Vector2(float x, float y) {
			X = x;
			Y = y;
		}

		public static Vector2 operator +(Vector2 left, Vector2 right) {
			return new Vector2(left.X + right.X, left.Y + right.Y);
		}

		public static Vector2 operator -(Vector2 left, Vector2 right) {
			return new Vector2(left.X - right.X, left.Y - right.Y);
		}

		public static Vector2 operator -(Vector2 value) {
			return new Vector2(-value.X, -value.Y);
		}

		public static Vector2 operator *(Vector2 value, float scale) {
			return new Vector2(value.X * scale, value.Y * scale);
		}

		public static Vector2 operator *(float scale, Vector2 value) {
			return value * scale;
		}

		public static Vector2 operator /(Vector2 value, float scale) {
			return new Vector2(value.X / scale, value.Y / scale);
		}

		public override string ToString() {
			return string.Format("X:{0} Y:{1}", X, Y);
		}
	}
}
