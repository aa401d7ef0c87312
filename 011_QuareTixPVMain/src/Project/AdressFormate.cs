/*
 * Loads a tab-separated file into this dictionary, mapping each token listed in a line's second
 * field to the name in its first field.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace QuareTix.PV.Main.Project
{
    /// <summary>
    /// Formates für die Adressen
    /// </summary>
    public class AdressFormate:Dictionary<string,string>
    {
        
            public void Load(){
                StreamReader reader=new StreamReader(ProgramConfiguration.ConfigInfo.AdressFormatePath);
            string st="";
                ArrayList alines=new ArrayList();
                // st starts as an empty string so the loop runs at least once, and it ends when
                // ReadLine returns null at end of file.
                while (st!=null)
                {
                    st=reader.ReadLine();
                    if (st!=null)
                    {
                        alines.Add(st);
                    }
                }
                reader.Close();
            foreach (string line in alines)
            {

                List<string> list1=line.Split('\t').ToList();
                // Lines without a tab are skipped.
                if (list1.Count < 2)
                {
                    continue;
                }
                string key=list1[0];
                string tmp=list1[1];
                // Commas and spaces both separate tokens, so the line A<tab>x, y yields x→A and
                // y→A.
                List<string> list2 = tmp.Split(new[]{',',' '},StringSplitOptions.RemoveEmptyEntries).ToList();
                foreach (string s in list2)
                {
                    // Add throws on a token already present, whether it is repeated in the file or
                    // left from an earlier Load, since the dictionary is never cleared.
                    this.Add(s,key);
                }
            }
            }
    }
}
