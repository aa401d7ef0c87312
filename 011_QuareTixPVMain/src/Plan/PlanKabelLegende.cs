/*
 * Builds the colored cable legend texts for a plan from three public anchor fields. KabelLegende
 * yields nothing unless cables are shown. Otherwise it always adds the string and AC entries, and
 * adds the DC main-line entry only when the DC anchor has a nonzero X. Each entry comes from
 * CreateLegendenText, which offsets its anchor and uses an 8-point copy of the configured font.
 */
using System.Collections.Generic;
using System.Drawing;
using QuareTix.Common.CAD;
using QuareTix.Common.Forms;
using QuareTix.PV.Main.Properties;
using SlimDX;
using System.Runtime.CompilerServices;
namespace QuareTix.PV.Main.Plan
{
	public class PlanKabelLegende
	{
		public Vector2 OrtsVectorStrang;

		public Vector2 OrtsVectorDC;

		public Vector2 OrtsVectorAC;

		[MethodImpl(MethodImplOptions.NoInlining)]
		public List<PlanElement> KabelLegende(bool isKabel)
		{
			List<PlanElement> list = new List<PlanElement>();
			if (!isKabel)
			{
				return list;
			}
			PlanText strangText = CreateLegendenText(this.OrtsVectorStrang, StandardVektoren.Strangfarbe, Resources.RS_Strangleitung);
			list.Add(strangText);
			// A zero X on the DC anchor is taken to mean there is no DC main line, so that entry
			// is left out.
			if (this.OrtsVectorDC.X != 0f)
			{
				list.Add(CreateLegendenText(OrtsVectorDC, StandardVektoren.DCfarbe, Resources.RS_DCHauptleitung));
			}
			PlanText acText = CreateLegendenText(this.OrtsVectorAC, StandardVektoren.ACfarbe, Resources.RS_ACLeitung);
			list.Add(acText);
			return list;
		}

		[MethodImpl(MethodImplOptions.NoInlining)]
		private PlanText CreateLegendenText(Vector2 ortsVector, Color farbe, string text)
		{
			var planText = new PlanText(ortsVector + StandardVektoren.HalbeHoehe - StandardVektoren.Breite, StandardVektoren.Textgroesse + StandardVektoren.ViermalBreite + StandardVektoren.Hoehe)
			{
				TextAlign = PlanTextAlignTypes.LeftMiddle,
				Text = text,
				LineColor = farbe,
				TextFont = new Font(GuiConfig.Instance.AlsavexFont.Name, 8f)
			};
			return planText;
		}
	}
}
