/*
 * Plain data holder for one tree node, linked upward through Parent, with no logic.
 */
using System;

namespace QuareTix.PV.Contracts {
	public class TreeNodeAdapter {
		public string Caption { get; set; }
		public Guid Category { get; set; }
		public bool IsFavoriteNode { get; set; }
		public TreeNodeAdapter Parent { get; set; }
		public object Picture { get; set; }
	}
}
