/*
 * Turns column-oriented string results into text tables and a plot script. WriteCSV and WriteDAT
 * each take one list per column, name every column from the entry at the header index, rebuild the
 * data row by row in a DataTable, then join each row's cells with a separator. CSV uses the
 * current culture's list separator and formatting, DAT uses spaces and the invariant culture.
 * WriteGP builds plot entries from the column names and fills them into a template read from
 * config.txt, writing the result to mycommand.plt.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.IO;
using System.Data;
using System.Globalization;

namespace QuareTix.Simulation
{
    public class FileController
    {
        /// <summary>
        /// Each inner list is one column and should be at least as long as results[0]. A DataTable
        /// needs distinct column names, so two columns with the same header entry make Columns.Add
        /// throw.
        /// </summary>
        public static string WriteCSV(List<List<string>> results, int header)
        {
            DataTable outputresults = new DataTable();
            foreach (List<string> result in results)
            {
                outputresults.Columns.Add(result[header], typeof(string));
            }

            // Rows cover every entry of the first column, including the header entry, so the
            // header line is also written. Example: the columns ["t","0"] and ["a","5"] with
            // header 0 and separator ";" give "t;a" then "0;5".
            for (int i = 0; i < results[0].Count; i++)
            {
                object[] rows = new object[outputresults.Columns.Count];
                int j = 0;
                foreach (List<string> column in results)
                {
                    rows[j] = Convert.ToString(column[i], CultureInfo.CurrentCulture);
                    j++;
                }
                outputresults.Rows.Add(rows);
            }

            string seperator = CultureInfo.CurrentCulture.TextInfo.ListSeparator;
            StringBuilder contentCSVbuilder = new StringBuilder();
            foreach (DataRow inputrow in outputresults.Rows)
            {
                for (int i = 0; i < outputresults.Columns.Count; i++)
                {
                    contentCSVbuilder.Append(inputrow[i] + seperator);
                }
                // Drops the separator appended after the last cell of the row.
                contentCSVbuilder.Remove(contentCSVbuilder.Length - 1, 1);
                contentCSVbuilder.AppendLine();
            }
            return contentCSVbuilder.ToString();
        }


        public static string WriteDAT(List<List<string>> results, int header)
        {
            DataTable outputresults = new DataTable();
            foreach (List<string> result in results)
            {
                outputresults.Columns.Add(result[header], typeof(string));
            }

            for (int i = 0; i < results[0].Count; i++)
            {
                object[] rows = new object[outputresults.Columns.Count];
                int j = 0;
                foreach (List<string> column in results)
                {
                    rows[j] = Convert.ToString(column[i], CultureInfo.InvariantCulture);
                    j++;
                }
                outputresults.Rows.Add(rows);
            }

            string seperator = CultureInfo.InvariantCulture.TextInfo.ListSeparator;
            // DAT cells are always separated by a single space, replacing the separator just read.
            seperator = " ";
            string hashtag = "";
            StringBuilder contentDATbuilder = new StringBuilder();
            int count = 0;
            foreach (DataRow inputrow in outputresults.Rows)
            {
                if (count < 2) contentDATbuilder.Append(hashtag);
                for (int i = 0; i < outputresults.Columns.Count; i++)
                {
                    // Empty or single-space cells become null, so each row keeps the same number
                    // of space-separated fields.
                    object test = (inputrow[i].Equals(string.Empty) || inputrow[i].Equals(" ")) ? "null" : inputrow[i];
                    contentDATbuilder.Append(test + seperator);
                }
                contentDATbuilder.Remove(contentDATbuilder.Length-1, 1);
                contentDATbuilder.AppendLine();
                count++;
            }
            return contentDATbuilder.ToString();
        }

        public static void WriteGP(List<List<string>> results, string file)
        {
            // Counts the entries after the first one, without the last. Example: 4 entries give a
            // count of 2.
            int count = results.Count - 2;
            
            string gplotname = "";
            string gplot = "";
            // The first entry of results is skipped. Column i+1 of the data file is plotted, and
            // the last column follows the final series, titled " Total".
            for (int i = 1; i < results.Count - 1; i++)
            {
                gplotname = results[i][0];
                // With 4 entries, i=1 plots column 2. The final pass, i=2, plots column 3 and then
                // column 4 with the title suffix " Total".
                if (i < results.Count - 2)
                {
                    gplot += "'" + file + "' using 1:" + (i + 1) + " title '" + gplotname + "' w lines lw 1, ";
                }
                else
                {
                    gplot += "'" + file + "' using 1:" + (i + 1) + " title '" + gplotname + "' w lines lw 1, '"
                        + file + "' using 1:" + (i + 2) + " title '" + gplotname + " Total' w lines lw 1";
                }
            }

            // The template is read from config.txt, and its {grid}, {number} and {plots}
            // placeholders are replaced.
            string gplotprep = System.IO.File.ReadAllText("config.txt");
            gplotprep = gplotprep.Replace("{grid}", "");
            gplotprep = gplotprep.Replace("{number}", count.ToString());
            gplotprep = gplotprep.Replace("{plots}", gplot);

            // The script is written to the current working directory and replaces any earlier file
            // of that name.
            System.IO.File.WriteAllText("mycommand.plt", gplotprep);

        }
    }
}
