/*
 * Holds one report entry that can be checked and shown, with a localized label and a list of child
 * entries. The label is looked up again on every read from an expression that selects a Resources
 * member.
 */
namespace QuareTix.PV.Main.Presentation
{
	using System;
	using System.Collections.Generic;
	using System.Diagnostics.CodeAnalysis;
	using System.Linq.Expressions;
	using QuareTix.PV.Main.ProgramConfiguration;
	using QuareTix.PV.Main.Properties;

	public class ReportConfigItems
	{
		public ReportConfigItems(Expression<Func<Resources, object>> aTextMember, Guid aId)
		{
			TextMember = aTextMember;
			Checked = true;
			Visible = true;
			Id = aId;
			Childs = new List<ReportConfigItems>();
		}

		public bool Checked { get; set; }

		public List<ReportConfigItems> Childs { get; set; }

		public Guid Id { get; set; }

		[SuppressMessage("Microsoft.Design", "CA1065:DoNotRaiseExceptionsInUnexpectedLocations", Justification = "These exceptions occure if someone added a label but not fetch a value, text = null")]
		private Expression<Func<Resources, object>> TextMember { get; set; }

		public string Text
		{
			get
			{
				return ResourceHelper.GetString(TextMember);
			}
		}

		public bool Visible { get; set; }

		public bool ShowInReport
		{
			get
			{
				// An entry appears in the report only when it is both visible and checked, and
				// both start as true.
				return Visible && Checked;
			}
		}
	}
}
