/*
 * Wraps a product list for XML import and export. Products is the list that code works with, and
 * XmlSerializer skips it. ProductSerialized exposes the same data as a copied array under the
 * element name Products, and its setter copies an array back into a new list. The XmlArrayItem
 * attributes name the Product subtypes that the serializer can write and read. Version is written
 * as an XML attribute and starts as 1.0.
 */
using QuareTix.Database.Model.AirCollector;
using QuareTix.Database.Model.Boiler;
using QuareTix.Database.Model.Collector;
using QuareTix.Database.Model.Common;
using QuareTix.Database.Model.Heatpump;
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using System.Xml.Serialization;

namespace QuareTix.Database.ImportExport
{
[ComVisible(true), Serializable]
public class Components
	{
		[XmlIgnore]
		public virtual IList<Product> Products
		{
			get
			{
				return this._products;
			}
			set
			{
				this._products = value;
			}
		}

		[XmlArrayItem(typeof(Absorbermatte))]
		[XmlArrayItem(typeof(Flachkollektor))]
		[XmlArrayItem(typeof(Fresnelkollektor))]
		[XmlArrayItem(typeof(Kessel))]
		[XmlArrayItem(typeof(LuftWasserWaermepumpe))]
		[XmlArrayItem(typeof(Luftkollektor))]
		[XmlArrayItem(typeof(Parabolrinnenkollektor))]
		[XmlArrayItem(typeof(Roehrenkollektor))]
		[XmlArrayItem(typeof(SoleWasserWaermepumpe))]
		[XmlArrayItem(typeof(SystemTemplate))]
		[XmlArray("Products")]
		public virtual Product[] ProductSerialized
		{
			get
			{
				Product[] result;
				if (this._products == null)
				{
					result = null;
				}
				else
				{
					result = System.Linq.Enumerable.ToArray<Product>(this._products);
				}
				return result;
			}
			set
			{
				// A null array leaves Products null, even though the constructor starts it as an
				// empty list.
				if (value == null)
				{
					this._products = null;
				}
				else
				{
					this._products = new List<Product>(value);
				}
			}
		}

		public Components()
		{
			this._products = new List<Product>();
		}

		[XmlAttribute]
		public string Version = "1.0";
		private IList<Product> _products = null;
	}
}
