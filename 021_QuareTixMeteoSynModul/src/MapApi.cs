/*
 * Drives a browser map by turning fluent calls into Script messages on the message bus, and
 * redraws the markers whenever a MapApiLocation message arrives. SetCity stores the current city
 * and its JSON form, which the marker and centering calls then use. LastActualization throttles
 * map updates.
 */
using System;
using QuareTix.MeteoSynModul.Properties;
using log4net;
using Newtonsoft.Json;

namespace QuareTix.MeteoSynModul
{
	public class MapApi : IMapApi
	{
		private Location _city;
		private string _cityJson;

		private DateTime LastActualization = DateTime.Now;
		private readonly ILog _log = LogManager.GetLogger(typeof(MapApi));

		public MapApi()
		{
			MessageBus<MapApiLocation>.Instance.MessageReceiver += MarkLocation;
		}

		public IMapApi AddMarker()
		{
			SendScript("addMarker", _cityJson);
			return this;
		}

		public IMapApi AddSpecialMarker()
		{
			var json = JsonConvert.SerializeObject(_city);
			SendScript("addSpecialMarker", json, MarkerType.High);
			return this;
		}

		public IMapApi BlockUpdate()
		{
			SendScript("BlockUpdate");
			return this;
		}

		public IMapApi CenterMap()
		{
			if (_city != null)
			{
				SendScript("centerMap", _city.Lat, _city.Lon);
			}
			return this;
		}

		public bool CheckIfMapUpdateIsPossible()
		{
			// Allows an update only when more than one second has passed since the last allowed
			// one, and moves the mark forward. After MapUpdateIsNotPossibleFor(5), the next true
			// comes about six seconds later.
			if (DateTime.Now.CompareTo(LastActualization.AddSeconds(1)) > 0)
			{
				LastActualization = DateTime.Now;
				return true;
			}
			return false;
		}

		public void GetNearest(string location)
		{
			new MapBrowserLocation(location);
		}

		public IMapApi MapUpdateIsNotPossibleFor(int sec)
		{
			LastActualization = DateTime.Now.AddSeconds(sec);
			return this;
		}

		public void Notify(string message)
		{
			DomainEvents.Raise(new Notice { Message = message });
		}

		public IMapApi RemoveAllMarker()
		{
			SendScript("removeMarker");
			return this;
		}

		public IMapApi SetBounds(Bounding box)
		{
			if (box != null)
			{
				SendScript("setBounds", box.South, box.West, box.North, box.East);
			}
			return this;
		}

		public IMapApi SetCity(Location city)
		{
			_city = city;
			_cityJson = JsonConvert.SerializeObject(_city);
			return this;
		}

		public IMapApi SetMarkerFor(System.Collections.Generic.IList<Location> cities)
		{
			if (cities != null)
			{
				// Each city gets a special marker, and afterwards the current city becomes the
				// mean of all coordinates; for example, latitudes 10 and 20 give 15. An empty list
				// divides 0 by 0 and yields NaN.
				var avg = new Location();
				foreach (var c in cities)
				{
					SetCity(c);
					avg.Lon = avg.Lon + c.Lon;
					avg.Lat = avg.Lat + c.Lat;
					AddSpecialMarker();
				}

				avg.Lon = avg.Lon/cities.Count;
				avg.Lat = avg.Lat / cities.Count;
				SetCity(avg);
			}
			return this;
		}

		public IMapApi SetTextInPopup(string text)
		{
			SendScript("setNewMarkerContent", text);
			return this;
		}

		public IMapApi UnBlockUpdate()
		{
			SendScript("EndUpdate");
			return this;
		}

		private void MarkLocation(object sender, MessageBusEventArgs<MapApiLocation> e)
		{
			// SetCity runs after SetMarkerFor so that the message's own location replaces the
			// averaged point before centering and adding the normal marker.
			RemoveAllMarker()
				.SetMarkerFor(e.Message.nearest)
				.SetCity(e.Message.location)
				.CenterMap()
				.AddMarker();
		}

		private void SendScript(string command, params object[] args)
		{
			var param = string.Empty;
			foreach (var arg in args)
			{
				param = param + arg + @" , ";
			}

			MessageBus<Script>.Instance.SendMessage(this, new Script(command, args));
		}
	}
}
