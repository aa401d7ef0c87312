using System;
using System.Diagnostics.CodeAnalysis;

using QuareTix.Common.Properties;
using QuareTix.Common.UnitConversion.Internal;

namespace QuareTix.Common.UnitConversion
{
	/// <summary>
	/// Unit
	/// </summary>
	public partial class Unit
	{
		/// <summary>
		/// Gets a value indicating the ID.
		/// </summary>
		public Guid ID
		{
			// The identifier only changes through the constructor, so each defined unit keeps the
			// fixed Guid it was created with.
			get;
			private set;
		}

		/// <summary>
		/// Gets a value indicating the name.
		/// </summary>
		public string Name
		{
			get;
			private set;
		}

		/// <summary>
		/// Gets a value indicating the symbol.
		/// </summary>
		public string Symbol
		{
			get;
			private set;
		}

		/// <summary>
		/// Gets a value indicating the factor.
		/// </summary>
		public double Factor
		{
			get;
			private set;
		}

		/// <summary>
		/// Gets a value indicating the offset.
		/// </summary>
		public double Offset
		{
			get;
			private set;
		}

		/// <summary>
		/// Gets a value indicating the dimension.
		/// </summary>
		public Dimension Dimension
		{
			get;
			private set;
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="Unit"/> class.
		/// </summary>
		[SuppressMessage ( Constants.MicrosoftDesignRules, Constants.IdentifiersShouldMatchPatternsMessage, MessageId = "zeichen", Justification = "German spelling" )]
		public Unit (
			Guid id, 
			string name,
			string zeichen, 
			double faktor,
			double offset,
			Dimension dimension
			)
		{
			// All six values are stored exactly as passed; nothing is validated here, so null name
			// or symbol and any factor, including zero, are kept.
			ID = id;
			Name = name;
			Symbol = zeichen;
			Factor = faktor;
			Offset = offset;
			Dimension = dimension;
		}

		/// <summary>
		/// Gets the name und zeichen.
		/// </summary>
		public string GetNameUndZeichen ()
		{
			// A null Symbol becomes an empty string in Concat, so "Meter" with "m" gives "Meter
			// (m)" and an empty symbol gives "Meter ()".
			return string.Concat ( Name, " (", Symbol, ")" );
		}
	}
}
