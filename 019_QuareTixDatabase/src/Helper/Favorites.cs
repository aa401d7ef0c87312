/*
 * Keeps an in-memory list of favorite strings, loaded from and saved to a UTF-8 text file with one
 * entry per line. Add, Contains and Remove trim their argument and ignore null, and Add also skips
 * empty and duplicate entries; lines read by ReadFromFile are stored untrimmed and unchecked.
 */
using System.Collections;
using System.IO;
using System.Runtime.InteropServices;
using System.Text;
using QuareTix.Database.Interfaces;

namespace QuareTix.Database.Helper
{
	[ComVisible(true)]
	public class Favorites : IParameterlessConstructor<Favorites>
	{
		private readonly ArrayList _favs = new ArrayList();

		public void ReadFromFile(string fileName)
		{
            // Clearing first means a missing file leaves the list empty rather than holding
            // earlier entries.
            this._favs.Clear();
			if (!File.Exists(fileName))
				return;

			using (var f = new FileStream(fileName, FileMode.Open))
			{
				using (var streamReader = new StreamReader(f, Encoding.UTF8))
				{
					while (!streamReader.EndOfStream)
					{
						this._favs.Add(streamReader.ReadLine());
					}
				}
			}
		}

		/// <summary>
		/// Returns the live list itself, so changes made through it bypass Add's checks.
		/// </summary>
		public ArrayList GetFavorites()
		{
			return this._favs;
		}

		public bool Contains(string favorite)
		{
			if (favorite == null)
			{
				return false;
			}
			string fav = favorite.Trim();
			return this._favs.Contains(fav);
		}

		public void Add(string favorite)
		{
			if (favorite == null)
			{
				return;
			}
			string fav = favorite.Trim();
			if (fav.Length == 0 || this._favs.Contains(fav))
			{
				return;
			}
			this._favs.Add(fav);
		}

		public void Remove(string favorite)
		{
			if (favorite == null)
			{
				return;
			}
			string fav = favorite.Trim();
			this._favs.Remove(fav);
		}

		public void WriteToFile(string fileName)
		{
            // FileMode.Create truncates an existing file, so it ends up holding exactly the
            // current entries.
            using (var f = new FileStream(fileName, FileMode.Create))
			{
				using (var streamWriter = new StreamWriter(f, Encoding.UTF8))
				{
					foreach (string fav in this._favs)
					{
						streamWriter.WriteLine(fav);
					}
					streamWriter.Flush();
				}
			}
		}
	}
}
