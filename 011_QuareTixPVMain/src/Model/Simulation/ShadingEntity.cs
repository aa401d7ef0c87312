/*
 * Builds the inverter layout used for simulation from the registered inverter systems. When
 * shading data is present, it merges inverters whose modules see identical shading into one entry
 * that carries a count. Callers add systems with NewInverterSystem, pass shading arrays to
 * SetShadows, then call GetPvSystems. After each SetShadows the grouping is recomputed once and
 * then reused until shading is set again. Grouping hashes each module's shading with MD5, then
 * hashes each inverter from its modules' hashes. GetMPPMapper turns positions in the grouped
 * layout back into the MPP objects of each group's first inverter.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using QuareTix.PV.Main.Inverter;
using System.Security.Cryptography;
using QuareTix.PV.Main.ProgramConfiguration;
using System.IO;

namespace QuareTix.PV.Main.Model.Simulation
{
    public class ShadingEntity
    {
        private static ShadingEntity instance;

        /// <summary>
        /// Creates the instance on first access; every later access returns the same object.
        /// </summary>
        public static ShadingEntity Instance
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get
            {
                if (instance == null)
                {
                    instance = new ShadingEntity();
                }
                return instance;
            }
        }

        /// <summary>
        /// A system's position in this list is the system index used by GetMPPClean and by the
        /// grouping keys.
        /// </summary>
        public List<InverterSystem> InverterSystems;

        /// <summary>
        /// Pairs of a sequential key and a caller-supplied value, read back by
        /// GetKabelIndexModelClass.
        /// </summary>
        private List<KeyValuePair<int, int>> wrIndexMapper;
        /// <summary>
        /// Direct shading per module: the outer index is the module index that MPP string entries
        /// refer to, and the inner list holds that module's samples. Static, so every instance
        /// shares it.
        /// </summary>
        private static List<List<Abschattungsgrad>> dirShadows;
        /// <summary>
        /// Diffuse shading per module, read at the same position as the matching dirShadows entry.
        /// </summary>
        private static List<double> difShadows;

        /// <summary>
        /// Set by SetShadows and cleared after regrouping, so GetPvSystems recomputes only when
        /// shading has changed.
        /// </summary>
        private bool changedShadows;

        private List<QuareTix.PV.Main.Inverter.PvSystem> genVerschaltung = null;
        /// <summary>
        /// Maps "system, grouped inverter, tracker" keys to MPPs of the first inverter in each
        /// group; null means no grouping is active.
        /// </summary>
        private Dictionary<string, MPP> nuancedMppMapper = null;

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public ShadingEntity()
        {
            this.Init();
        }

        /// <summary>
        /// Replaces both lists, which drops registered systems and index mappings; shading data and
        /// the cached grouping stay as they are.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public void Init()
        {
            InverterSystems = new List<InverterSystem>();
            wrIndexMapper = new List<KeyValuePair<int, int>>();
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public InverterSystem NewInverterSystem()
        {
            InverterSystem ivs = new InverterSystem();
            InverterSystems.Add(ivs);
            return ivs;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public void SetWrIndexMapper(int i)
        {
            // Keys run 0, 1, 2 in call order, so the third call stores key 2 with whatever value
            // is passed.
            int key = wrIndexMapper.Count > 0 ? wrIndexMapper.Last().Key + 1 : 0;
            wrIndexMapper.Add(new KeyValuePair<int, int>(key, i));
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public int GetKabelIndexModelClass(int kabelIndex)
        {
            // Linear search that returns -1 when the key was never stored.
            foreach (KeyValuePair<int, int> pair in wrIndexMapper)
            {
                if (pair.Key == kabelIndex)
                {
                    return pair.Value;
                }
            }
            return -1;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public void SetShadows(List<List<Abschattungsgrad>> dirShadows, List<double> difShadows)
        {
            ShadingEntity.dirShadows = dirShadows;
            ShadingEntity.difShadows = difShadows;
            this.changedShadows = true;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public InverterSystem GetInverterSystem(object connectedInvSys)
        {
            // Returns the first system whose ConnectedModelInvSys matches, or null for null input
            // or no match.
            if(connectedInvSys == null)
            {
                return null;
            }
            foreach (InverterSystem invSys in this.InverterSystems)
            {
                if (invSys.ConnectedModelInvSys == connectedInvSys)
                {
                    return invSys;
                }
            }
            return null;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public List<QuareTix.PV.Main.Inverter.PvSystem> GetPvSystems()
        {
            // Full layout: one PvSystem per registered system and one new WrObj per inverter with
            // count 1, built anew on every call.
            List<QuareTix.PV.Main.Inverter.PvSystem> pvSystemMaximal = new List<QuareTix.PV.Main.Inverter.PvSystem>();
            foreach (InverterSystem invSys in InverterSystems)
            {
                QuareTix.PV.Main.Inverter.PvSystem verschaltung = new QuareTix.PV.Main.Inverter.PvSystem();
                foreach (Inverter inv in invSys.Inverters)
                {
                    // Throws InvalidCastException if the connected model inverter is not a WrObj.
                    WrObj oldWr = (WrObj)inv.ConnectedModelInv;
                    WrObj newWr = new WrObj();
                    newWr.AnzahlPhase1 = oldWr.AnzahlPhase1;
                    newWr.AnzahlPhase2 = oldWr.AnzahlPhase2;
                    newWr.AnzahlPhase3 = oldWr.AnzahlPhase3;
                    newWr.HasLeistungsoptimierer = oldWr.HasLeistungsoptimierer;
                    newWr.Inverter = oldWr.Inverter;
                    newWr.MppListe = oldWr.MppListe;
                    newWr.WrGuid = oldWr.WrGuid;
                    newWr.WrId = oldWr.WrId;
                    newWr.Haeufigkeit = 1;
                    verschaltung.Add(newWr);
                }
                pvSystemMaximal.Add(verschaltung);
            }

            // Grouping needs both shading lists. It is recomputed only after SetShadows; otherwise
            // the cached grouping is returned and the full layout built above is discarded.
            if(dirShadows != null && difShadows != null)
            {
                if(this.changedShadows)
                {
                    genVerschaltung = GenerateVerschaltungUsingShadings(pvSystemMaximal);
                }
                return genVerschaltung;
            }
            else
            {
                // With the mapper cleared, GetMPPMapper falls back to GetMPPClean.
                nuancedMppMapper = null;
                return pvSystemMaximal;
            }
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private List<QuareTix.PV.Main.Inverter.PvSystem> GenerateVerschaltungUsingShadings(List<QuareTix.PV.Main.Inverter.PvSystem> pvSystemMaximal)
        {
            // One UTF-16 encoder writes every hash input, so equal text always gives equal bytes.
            UnicodeEncoding encoder = new UnicodeEncoding();
            nuancedMppMapper = new Dictionary<string, MPP>();
            List<string> dirHashes = new List<string>();
            MemoryStream ms;
            // One hash per module: each sample is written as NUMBER_SIGN, then time, PIPE and hor,
            // then NUMBER_SIGN and the module's diffuse value, and the result is MD5 hashed. The
            // ver component is not written, so samples that differ only in ver hash the same.
            foreach (List<Abschattungsgrad> list in dirShadows)
            {
                ms = new MemoryStream();
                foreach (Abschattungsgrad abg in list)
                {
                    this.WriteToStream(ms, encoder, StringResources.NUMBER_SIGN);
                    this.WriteToStream(ms, encoder, abg.time + StringResources.PIPE + abg.hor);                    
                }
                // IndexOf finds this list's position in dirShadows and pairs it with the diffuse
                // value at that position.
                this.WriteToStream(ms, encoder, StringResources.NUMBER_SIGN + difShadows[dirShadows.IndexOf(list)]);
                dirHashes.Add(GetHash(ms));

            }

            List<QuareTix.PV.Main.Inverter.PvSystem> result = pvSystemMaximal;

            List<QuareTix.PV.Main.Inverter.PvSystem> resultVerschaltung = new List<QuareTix.PV.Main.Inverter.PvSystem>();
            
            // Counts systems so that MPP lookups and mapper keys use the same index as
            // InverterSystems.
            int iVerschaltung = 0;
            //Iteration über WR-Systeme
            foreach (QuareTix.PV.Main.Inverter.PvSystem verschaltung in result)
            {
                QuareTix.PV.Main.Inverter.PvSystem wrList = new QuareTix.PV.Main.Inverter.PvSystem();
                List<string> invHashes = new List<string>();
                int iWr = 0;
                //Iteration über Wechselrichter
                foreach (WrObj wr in verschaltung)
                {
                    WrObj w = wr;
                    string invHash = "";
                    ms = new MemoryStream();

                    int iMpp = 0;
                    //Iteration über MPPT 1, 2, 3
                    foreach (MPPTracker item in w.MppListe)
                    {
                        MPPTracker t = item;
                        if (!t.IsFree)
                        {
                            // Depends on the full layout keeping the order of InverterSystems and
                            // their Inverters, so that system, inverter and tracker positions line
                            // up.
                            MPP mpp = this.GetMPPClean(iVerschaltung, iWr, iMpp);
                            int numStrings = t.Strings;
                            int numPVModule = t.NumberInSeries;
                            if (mpp != null)
                            {
                                for (int j = 0; j < numStrings; j++)
                                {
                                    for (int k = 0; k < numPVModule; k++)
                                    {
                                        // Only the first Strings strings and the first
                                        // NumberInSeries modules of each string are read; each
                                        // index must be a valid position in dirHashes.
                                        int index = mpp.Strings[j].PVModuleIndices[k];
                                        string dirHash = dirHashes[index];
                                        this.WriteToStream(ms, encoder, dirHash!=null?dirHash:"");
                                    }
                                }
                            }
                        }
                        // Free trackers are counted as well, so this index stays aligned with the
                        // MPPs list.
                        iMpp++;
                    }
                    invHashes.Add(GetHash(ms));
                    iWr++;
                }

                // Groups inverters by hash: the first inverter with a given hash becomes the
                // group's copy, and later ones only raise its Haeufigkeit.
                Dictionary<string, WrObj> hashes = new Dictionary<string, WrObj>();
                //Iteration über WR-System
                foreach (WrObj item in verschaltung)
                {
                    WrObj w = item;
                    // IndexOf pairs this inverter with its hash by position.
                    int idx = verschaltung.IndexOf(w);
                    string hash = invHashes[idx];
                    if (hashes.ContainsKey(hash))
                    {
                        hashes[hash].Haeufigkeit++;
                    }
                    else
                    {
                        WrObj newWr = new WrObj();
                        newWr.AnzahlPhase1 = w.AnzahlPhase1;
                        newWr.AnzahlPhase2 = w.AnzahlPhase2;
                        newWr.AnzahlPhase3 = w.AnzahlPhase3;
                        newWr.HasLeistungsoptimierer = w.HasLeistungsoptimierer;
                        newWr.Inverter = w.Inverter;
                        newWr.MppListe = w.MppListe;
                        newWr.WrGuid = w.WrGuid;
                        newWr.WrId = w.WrId;
                        newWr.Haeufigkeit = 1;
                        hashes.Add(hash, newWr);
                        //Mapping
                        foreach (MPPTracker t in w.MppListe)
                        {
                            MPPTracker t1 = t;
                            int idxMpp = w.MppListe.IndexOf(t1);
                            // The group index is hashes.Count - 1, which is the order in which the
                            // hash was first seen. Example: inverters 0 and 2 share a hash and
                            // inverter 1 differs. Group 0 keys point at inverter 0's MPPs and
                            // group 1 keys at inverter 1's, while inverter 2 only raises group 0's
                            // Haeufigkeit to 2.
                            nuancedMppMapper.Add(GetKeyDictionary(iVerschaltung, hashes.Count - 1, idxMpp), this.GetMPPClean(iVerschaltung, idx, idxMpp));
                        }
                    }

                }

                foreach (KeyValuePair<string, WrObj> item in hashes)
                {
                    wrList.Add(item.Value);
                }
                resultVerschaltung.Add(wrList);

                iVerschaltung++;
            }

            // Marks the cache as current, so the next GetPvSystems call reuses this result.
            this.changedShadows = false;
            return resultVerschaltung;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private string GetHash(MemoryStream ms)
        {
            // Writing leaves the position at the end of the stream, and ComputeHash reads from the
            // current position, so the stream must be rewound first.
            ms.Seek(0, SeekOrigin.Begin);
            MD5 md5Hasher = new MD5CryptoServiceProvider();
            byte[] hashedBytes = md5Hasher.ComputeHash(ms);
            StringBuilder hashresult = new StringBuilder();
            foreach (byte itm in hashedBytes)
            {
                // Each byte becomes two lowercase hex digits, which gives 32 characters for the
                // 16-byte MD5 digest.
                hashresult.Append(itm.ToString("x2").ToLower());
            }
            return hashresult.ToString();
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private void WriteToStream(MemoryStream ms, UnicodeEncoding encoder, string item)
        {
            byte[] itemBytes = encoder.GetBytes(item);
            ms.Write(itemBytes, 0, itemBytes.Length);
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private string GetKeyDictionary(int invSys, int inv, int idMpp)
        {
            // For example, (1, 0, 2) gives "1", NUMBER_SIGN, "0", NUMBER_SIGN and "2" joined
            // together.
            return invSys + StringResources.NUMBER_SIGN + inv + StringResources.NUMBER_SIGN + idMpp;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public MPP GetMPPClean(int idInvSys, int idInv, int idMpp)
        {
            // Throws ArgumentOutOfRangeException for any index outside the registered systems,
            // inverters or trackers.
            return InverterSystems[idInvSys].Inverters[idInv].MPPs[idMpp];
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public MPP GetMPPMapper(int idInvSys, int idInv, int idMpp)
        {
            // Without grouping, the indices refer directly to the registered layout.
            if(nuancedMppMapper == null)
            {
                return this.GetMPPClean(idInvSys, idInv,  idMpp);
            }
            // With grouping, idInv is the group index; a key that was never added throws
            // KeyNotFoundException.
            return nuancedMppMapper[this.GetKeyDictionary(idInvSys, idInv, idMpp)];
        }

        /// <summary>
        /// One direct-shading sample: a time plus two sbyte components, of which only time and hor
        /// go into the module hash.
        /// </summary>
        public struct Abschattungsgrad
        {
            public int time;
            public sbyte hor;
            public sbyte ver;

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            public Abschattungsgrad(int time, sbyte hor, sbyte ver)
            {
                this.time = time;
                this.hor = hor;
                this.ver = ver;
            }
        }

    }
}
