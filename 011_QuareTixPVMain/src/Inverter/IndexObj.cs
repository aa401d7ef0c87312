/*
 * Builds a set of MPP tracker copies chosen by index from a combination list and scores how evenly
 * module counts spread over them. Fill copies the trackers and records how many are in use plus a
 * given total. Diff then sums each tracker's distance from the average, caching the result, so
 * Fill must run before Diff is first read.
 */
using System.Collections.Generic;
using System.Linq;

namespace QuareTix.PV.Main.Inverter
{
	public class IndexObj
    {
		#region Private members

        private int laenge;

        private int sum;

        private MPPTracker[] tupellist;

        /// <summary>
        /// Cached score; -1 means not yet computed.
        /// </summary>
        private int diff;
		#endregion Private members

		#region Public Accessors

        public int Diff
		{
			get
			{
                if (this.diff != -1)
                {
                    return this.diff;
                }
                this.diff = 0;
                // An empty array or no used trackers scores 0, which also avoids dividing by zero.
                if (this.Tupellist.Length == 0 || this.Laenge == 0)
                {
                    return this.diff;
                }
                // Integer division, e.g. Sum 10 over Laenge 3 gives 3; counts 4, 3, 3 then give a
                // score of 1.
                int num = this.Sum / this.Laenge;
                for (int i = 0; i < this.Tupellist.Count<MPPTracker>(); i++)
                {
                    // Free trackers are included here too, although Laenge counts only used ones.
                    this.diff += System.Math.Abs(this.Tupellist[i].AnzahlModule - num);
                }

                return this.diff;
			}
		}

		public int Laenge
        {
            get
            {
                return this.laenge;
            }
            private set
            {
                this.laenge = value;
            }
		}

        public int Sum
        {
            get
            {
                return this.sum;
            }
            private set
            {
                this.sum = value;
            }
		}

        public MPPTracker[] Tupellist
        {
            get
            {
                return this.tupellist;
            }
            set
            {
                this.tupellist = value;
            }
		}

		#endregion Public Accessors

        public IndexObj(int anz)
        {
            this.diff = -1;
            this.Tupellist = new MPPTracker[anz];
		}

        public bool Fill(List<int> indexEntry, List<MPPTracker> combiListe, List<int> mppStartListe, int gsum)
        {
            for (int i = 0; i < indexEntry.Count; i++)
            {
                MPPTracker mPPTracker = combiListe[indexEntry[i]];
                // Each entry is a new tracker, so changes here do not touch combiListe.
                MPPTracker mPPTracker2 = new MPPTracker(mPPTracker.Strings, mPPTracker.NumberInSeries, mPPTracker.ModuleAreaID, mPPTracker.WRID);
                mPPTracker2.BezugsMPPs.AddRange(mPPTracker.BezugsMPPs);
                this.Tupellist[i] = mPPTracker2;
                // Free trackers get their reference MPP reset to -1.
                if (this.Tupellist[i].IsFree)
                {
                    this.Tupellist[i].SetBezugsMPP(-1, 0);
                }
            }
            this.Laenge = this.Tupellist.Count((MPPTracker a) => !a.IsFree);
            this.Sum = gsum;
			return true;
		}
	}
}
