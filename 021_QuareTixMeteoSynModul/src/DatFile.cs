/*
 * Keeps a text file's lines in memory together with the folder and name used to load and save
 * them, and each public method returns the same instance so that calls can be chained. FilePath
 * and FileName must be set, by GetContent(string) or the setters, before GetContent() or SaveDat
 * run, since both combine them into the path they read or write in Latin-1.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Text;
using System.Text.RegularExpressions;
using System.IO;

namespace QuareTix.MeteoSynModul
{
	public class DatFile
	{
        /// <summary>
        /// Built on each read, so it follows later changes to either part.
        /// </summary>
        public string File { get { return Path.Combine(FilePath, FileName); } }

        public string FileName { get; set; }
        public string FilePath { get; set; }
        /// <summary>
        /// Public mutable list shared by all methods; GetContent() and CreateHeader clear it before
        /// filling it.
        /// </summary>
        public IList<string> Content=new List<string>();

        public DatFile GetContent(string datFile)
        {
            FileInfo file = new FileInfo(datFile);
            FilePath = file.DirectoryName;
            FileName = file.Name; 

		    return GetContent();
        }

		public DatFile GetContent()
		{
			Content.Clear();
			using (StreamReader sr = new StreamReader(Path.Combine(FilePath,FileName), System.Text.Encoding.GetEncoding("iso-8859-1")))
			{
				while (!sr.EndOfStream)
				{
					Content.Add(sr.ReadLine());
				}
			}
			return this;
		}

        public DatFile GetDatFileFormatFrom(Location location)
        {
            CreateHeader(location);

            for (int i = 0; i < 8760; i++)
            {
                Content.Add(@"todo 123");
            }

            return this;
        }

        public DatFile MoveCountryFromNameToFilename()
        {
            string firstLine = Content[0];
            // Greedy match on a final space and two capitals before the closing quote: a first
            // line "Bern CH" splits into an empty string, "Bern, CH and an empty string, so the
            // line becomes "Bern", CH is added as a subfolder and the name becomes Bern.dat.
            // Content[0] must exist.
            var regex = new Regex("(\".*) ([A-Z][A-Z])\"");
            if (regex.IsMatch(firstLine))
            {

                var split = regex.Split(firstLine);
                Content[0] = string.Format("{0}\"", split[1]);
                FilePath = Path.Combine(FilePath, split[2]);

                FileName = split[1].Replace("\"", string.Empty) + ".dat";

            }

            return this;
        }

		public  DatFile SaveDat()
		{
			StreamWriter streamWriter = null;
			try 
			{
			    DirectoryInfo dir=new DirectoryInfo(FilePath);
                if (!dir.Exists) { dir.Create(); }
                // Stored back, so File shows the name actually written.
                FileName = FileHelper.RemoveDiacritics(FileName);
                streamWriter = new StreamWriter(Path.Combine(FilePath, FileName), false, System.Text.Encoding.GetEncoding("iso-8859-1"));
				foreach (string line in Content) 
				{
					streamWriter.WriteLine(line);
				}
			}
			finally
			{
				if (streamWriter != null) { streamWriter.Close(); }
			}

	        return this;
		}

        public DatFile SetFileName(string filename)
        {
            FileName = filename;
            return this;
        }

        public DatFile SetPath(string path)
        {
            FilePath=path;
            return this;
        }

        #region private

            private void CreateHeader(Location location)
            {
                Content.Clear();
                Content.Add("\"" + location.Name + "\"");
                // Latitude and negated longitude go through GetDecimalToGradString, and altitude
                // and negated time zone are rounded to whole numbers; Lon 8.5 writes -8.30 and
                // TZone 1 writes -1.
                Content.Add(GeoHelper.GetDecimalToGradString(location.Lat) + "," + GeoHelper.GetDecimalToGradString(-1 * location.Lon) + "," + String.Format(CultureInfo.InvariantCulture, "{0:0}", location.Alt) + "," + String.Format(CultureInfo.InvariantCulture, "{0:0}", -1 * location.TZone) + ",-30");
                Content.Add(string.Empty);
                Content.Add("Ta\tGh\tFF\tRH");
            }

        #endregion




	}
}
