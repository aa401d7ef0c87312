/*
 * Formats legend labels as bullet lines: a label longer than the span given at construction is
 * split into pieces, each printed on its own line behind a bullet. Splitting prefers the last
 * space that still fits within the span and falls back to a hard cut when no space fits, recursing
 * on whatever text remains.
 */
using System.Collections;
using System.Collections.Generic;
using System.Runtime.CompilerServices;
using Infragistics.UltraChart.Resources;

namespace QuareTix.PV.Main.GUI
{
    public class LabelRenderer : IRenderLabel
    {
        /// <summary>
        /// Maximum characters per legend line before a label is split.
        /// </summary>
        private readonly int _span;

        [MethodImpl(MethodImplOptions.NoInlining)]
        public LabelRenderer(int span)
        {
            _span = span;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public string ToString(Hashtable context)
        {
            var label = (string) context["LabelData"];
            string str = @"•";
            // A label of at most _span characters is returned as one bullet line; longer ones
            // become one bullet line per piece, joined by newlines.
            if (label.Length > _span)
            {
                List<string> list = TextCut(label, _span);
                string translation = str;
                for (int i = 0; i < list.Count; i++)
                {
                    var item = list[i];
                    translation += item;
                    // The position in the list decides whether a separator follows, so no
                    // separator is added after the last piece.
                    if (i != list.Count - 1)
                        translation = translation + "\n" + str;
                }
                return translation;
            }
            else return str + label;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private List<string> TextCut(string label, int span)
        {
            List<string> list = new List<string>();
            // lastIndex is the position just after the first space, or 0 when there is no space.
            int lastIndex = label.IndexOf(' ') + 1;
            // With no space, or a first word that runs past the span, the label is hard-cut at
            // exactly span characters, e.g. a 12-letter word with span 10 gives a 10-letter piece
            // and a 2-letter rest.
            if (lastIndex > span || lastIndex == 0)
            {
                list.Add(label.Substring(0, span));
                string rest = label.Substring(span, label.Length - span);
                // A rest longer than span is split again by recursion; a shorter rest becomes the
                // final piece.
                if (rest.Length > span)
                {
                    foreach (string item in TextCut(rest, span))
                    {
                        string text = item;
                        list.Add(text);
                    }
                }
                else
                {
                    list.Add(rest);
                }
                return list;
            }
            else
            {
                // The cut point moves from space to space while the next break stays within span;
                // nextIndex equals lastIndex once no further space exists. With span 10, "Energy
                // from grid total" cuts after "Energy " because the next break would be at 12, and
                // the rest then becomes "from grid " and "total", with spaces kept at line ends.
                while (lastIndex < span)
                {
                    int nextIndex = label.Remove(0, lastIndex).IndexOf(' ') + 1 + lastIndex;
                    if (nextIndex > span || nextIndex == lastIndex)
                    {
                        break;
                    }
                    lastIndex = nextIndex;
                }
                list.Add(label.Substring(0, lastIndex));
                string rest = label.Substring(lastIndex, label.Length - lastIndex);
                if (rest.Length > span)
                {
                    foreach (string item in TextCut(rest, span))
                    {
                        string text = item;
                        list.Add(text);
                    }
                }
                else
                {
                    list.Add(rest);
                }
                return list;
            }
        }
    }
}
