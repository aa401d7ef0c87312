/*
 * Fixed category ids held as static Guid fields, parsed once when the class is first used and
 * compared by value wherever a category must be identified.
 */
using System;

namespace QuareTix.PV.Contracts {
	/// <summary>
	/// Stammkategorietypen
	/// </summary>
	public class CategoryTypes {
		public static Guid AllCategories = new Guid("11594D0E-9659-418a-9F0A-B2B6A700E89E");
		public static Guid Available = new Guid("f0c43b49-848e-4e6f-8406-7c83bb2c4d47");
		public static Guid Category = new Guid("c0a3c622-2018-49ef-a166-6cb2f1463b11");
		public static Guid Favorites = new Guid("362a99e8-96b7-464c-9d37-207f671cd7a0");
		public static Guid Selection = new Guid("f4691f3f-1c88-41dc-b7a6-7d8698444257");
		public static Guid UserDefined = new Guid("3be00386-17f0-4ba0-aa9a-2bdce3d2ca63");
	}
}
