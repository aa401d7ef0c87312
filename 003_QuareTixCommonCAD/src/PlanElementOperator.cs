/*
 * Fits a set of plan elements into a target box and provides the scaling and moving steps it uses.
 * ChangeDimension shifts the elements so their smallest position sits at the origin, scales every
 * element by one factor, then moves them toward the centre of the box, keeping at least the given
 * margins. Scaling recurses into block children and also scales polygon vertices, text extents and
 * fonts, and circle extents.
 */
#region

using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using SlimDX;

#endregion

namespace QuareTix.Common.CAD {
    public static class PlanElementOperator {
        public static void ChangeDimension(BoundingBox boxToFit, List<PlanElement> planElements, float ofsX,
                                           float ofsY) {
            var completeRow = new BoundingBox();
            // Smallest OrtsVector X and Y over all elements; on an empty list they stay at
            // float.MaxValue and the later moves touch nothing.
            float tmpMinX = float.MaxValue;
            float tmpMinY = float.MaxValue;
            foreach (PlanElement pl  in planElements) {
                PlanElement pli = pl;
                BoundingBox box = pli.Box();
                completeRow = BoundingBox.Merge(completeRow, box);
                if (pli.OrtsVector.X < tmpMinX) {
                    tmpMinX = pli.OrtsVector.X;
                }
                if (pli.OrtsVector.Y < tmpMinY) {
                    tmpMinY = pli.OrtsVector.Y;
                }
            }
            // start with minimum
            Transalation(new Vector2(-tmpMinX, -tmpMinY), planElements);

            // Merging from a default box keeps the origin inside, so the ratios below divide the
            // free space by the content's far corner.
            completeRow = new BoundingBox();
            foreach (PlanElement pl  in planElements) {
                PlanElement pli = pl;
                BoundingBox box = pli.Box();
                completeRow = BoundingBox.Merge(completeRow, box);
            }
            // E.g. box maximum (200,100), margins 10 and content maximum (100,40) give 1.9 and
            // 2.25; the smaller is kept so both axes fit, and 0.95 leaves slack, giving 1.805.
            float xDif = (boxToFit.Maximum.X - ofsX)/completeRow.Maximum.X;
            float yDif = (boxToFit.Maximum.Y - ofsY)/completeRow.Maximum.Y;
            float factor = Math.Min(xDif, yDif);
            factor = 0.95f*factor;
            ChangeDimensionElements(factor, planElements);

            completeRow = new BoundingBox();
            foreach (PlanElement pl  in planElements) {
                PlanElement pli = pl;
                BoundingBox box = pli.Box();
                completeRow = BoundingBox.Merge(completeRow, box);
            }
            // Half the leftover space centres the content, but never less than the margin; e.g. if
            // the content maximum becomes 180.5, then 200 minus 180.5 halves to 9.75, which is
            // raised to a margin of 10.
            float xMove = Math.Abs((boxToFit.Maximum.X - completeRow.Maximum.X)/2);
            if (xMove < ofsX) {
                xMove = ofsX;
            }
            float yMove = Math.Abs((boxToFit.Maximum.Y - completeRow.Maximum.Y)/2);
            if (yMove < ofsY) {
                yMove = ofsY;
            }
            Transalation(new Vector2(xMove, yMove), planElements);
        }

        /// <summary>
        /// Fits the elements into boxToFit with no margin (011 PlanPresenter calls this form).
        /// </summary>
        public static void ChangeDimension(BoundingBox boxToFit, List<PlanElement> planElements) {
            ChangeDimension(boxToFit, planElements, 0, 0);
        }

        public static void ChangeDimensionElement(float factor, PlanElement planElement) {
            ChangeDimensionElements(factor, new List<PlanElement> { planElement });
        }

        /// <summary>
        /// Moves only OrtsVector; polygon vertices and block children are not shifted.
        /// </summary>
        public static void Transalation(Vector2 translationVector, List<PlanElement> planElements) {
            foreach (PlanElement pl  in planElements) {
                pl.OrtsVector = pl.OrtsVector + translationVector;
            }
        }

        private static void ChangeDimensionElements(float factor, List<PlanElement> planElements) {
            foreach (PlanElement planElement  in planElements) {
                planElement.OrtsVector = planElement.OrtsVector*factor;
                if (planElement is PlanPolygon) {
                    PlanPolygon planPolygon = planElement as PlanPolygon;
                    for (int i = 0; i < planPolygon.Polygon.Count; i++) {
                        planPolygon.Polygon[i] = planPolygon.Polygon[i]*factor;
                    }
                }
                if (planElement is PlanText) {
                    PlanText planText = planElement as PlanText;
                    planText.Dimension = planText.Dimension*factor;
                    // Fonts scale less than the geometry: a factor of at least 1 uses 0.33, above
                    // 0.8 uses 0.4, above 0.6 uses 0.6, otherwise 0.8; e.g. factor 0.5 turns size
                    // 6 into 2.4. A non-positive result is rejected by the Font constructor.
                    float scaleFactor = 0.33f;
                    if (factor < 1 && factor > 0.8) {
                        scaleFactor = 0.4f;
                    }
                    if (factor <= 0.8 && factor > 0.6) {
                        scaleFactor = 0.6f;
                    }
                    if (factor <= 0.6) {
                        scaleFactor = 0.8f;
                    }
                    planText.TextFont = new Font(planText.TextFont.FontFamily,
                                                 planText.TextFont.Size*factor*scaleFactor);
                }
                if (planElement is PlanCircle) {
                    PlanCircle planCircle = planElement as PlanCircle;
                    planCircle.Dimension = planCircle.Dimension*factor;
                }
                if (planElement is PlanBlock) {
                    PlanBlock planBlock = planElement as PlanBlock;
                    ChangeDimensionElements(factor, planBlock.PlanElements);
                }
            }
        }
    }
}
