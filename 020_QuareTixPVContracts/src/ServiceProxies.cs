/*
 * Supplies client-side WCF settings for the Mantis service and a data class describing product
 * fields. MantisServiceBinding holds an endpoint read once from a resource string and builds a
 * fresh basic HTTP binding on each CreateBinding call. ProductFieldInfo is a property bag whose
 * only logic is its constructor defaults and the unit-suffixed description.
 */
using System;
using System.ServiceModel;
using System.Text;
using System.Xml;

namespace QuareTix.PV.Contracts {
	internal static class MantisServiceBinding {
		public static EndpointAddress Endpoint;

		/// <summary>
		/// The static constructor runs once before first use of the class; if the resource URL is
		/// not a valid absolute URI, EndpointAddress throws and every later access fails with
		/// TypeInitializationException.
		/// </summary>
		static MantisServiceBinding() {
			Endpoint = new EndpointAddress(Resource.RS_Mantis_URL);
		}

		/// <summary>
		/// Each call returns a new binding, so changes one caller makes do not reach others.
		/// </summary>
		public static BasicHttpBinding CreateBinding() {
			// Buffered transfer requires MaxBufferSize to equal MaxReceivedMessageSize; both are
			// 65536 bytes, so a reply over 64 KiB fails instead of being read. All four timeouts
			// are one minute.
			BasicHttpBinding binding = new BasicHttpBinding {
				Name = "MantisBinding",
				CloseTimeout = TimeSpan.FromMinutes(1),
				OpenTimeout = TimeSpan.FromMinutes(1),
				ReceiveTimeout = TimeSpan.FromMinutes(1),
				SendTimeout = TimeSpan.FromMinutes(1),
				AllowCookies = false,
				BypassProxyOnLocal = false,
				HostNameComparisonMode = HostNameComparisonMode.StrongWildcard,
				MaxBufferSize = 65536,
				MaxBufferPoolSize = 524288L,
				MaxReceivedMessageSize = 65536L,
				MessageEncoding = WSMessageEncoding.Text,
				TextEncoding = Encoding.UTF8,
				TransferMode = TransferMode.Buffered,
				UseDefaultWebProxy = true
			};
			// These quotas cap parsed XML: a string over 8192 characters or an array over 16384
			// items is rejected even when the whole message fits within 64 KiB.
			binding.ReaderQuotas = new XmlDictionaryReaderQuotas {
				MaxDepth = 32,
				MaxStringContentLength = 8192,
				MaxArrayLength = 16384,
				MaxBytesPerRead = 4096,
				MaxNameTableCharCount = 16384
			};
			// With no security the binding accepts only an http address; an https URL in the
			// resource is rejected as an invalid scheme.
			binding.Security.Mode = BasicHttpSecurityMode.None;
			return binding;
		}
	}

	/// <summary>
	/// ProductFieldInfo
	/// </summary>
	public class ProductFieldInfo {
        private string _fieldDescription;
		private Guid _id;
        private bool _canUserViewField;
        private float _fieldFaktor;
        private string _fieldMask;
        private string _fieldMax;
        private string _fieldMin;
        private string _fieldName;
        private string _fieldShortDescription;
        private Type _fieldType;
        private string _fieldUnit;
        private object _fieldDefault;
        private bool _showAsDefault;
        private Guid _unitGroupID;

		#region Constructor
		/// <summary>
		/// ProductFieldInfo
		/// </summary>
		public ProductFieldInfo() {
			// Only these three differ from type defaults: factor 1.0, visible true, mask "-"; all
			// other fields start as null, false, 0 or Guid.Empty.
			_fieldFaktor = 1.0f;
			_canUserViewField = true;
			_fieldMask = "-";
		}
		#endregion	

        /// <summary>
        /// CanUserViewField
        /// </summary>
        /// <returns>bool</returns>
		public bool CanUserViewField {
			get {
				return _canUserViewField;
			}
			set {
				_canUserViewField = value;
			}
		}

        /// <summary>
        /// FieldDefault
        /// </summary>
        /// <returns>object</returns>
		public object FieldDefault {
			// FieldDefault is an untyped object, and nothing here ties its type to FieldType.
			get { return _fieldDefault; }
			set { _fieldDefault = value; }
		}

        /// <summary>
        /// Field Description
        /// </summary>
        /// <returns>string</returns>
		public string FieldDescription {
			get { return _fieldDescription; }
			set { _fieldDescription = value; }
		}

        /// <summary>
        /// FieldDescriptionWithUnit
        /// </summary>
        /// <returns>string</returns>
		public string FieldDescriptionWithUnit {
			get {
                // Only null counts as no unit: "Power" with "kW" gives "Power[kW]" with no space,
                // an empty unit gives "Power[]", and a null description gives "[kW]" because
                // concatenation treats null as empty.
                string _unit = (FieldUnit == null) ? String.Empty : "[" + FieldUnit + "]";
				return FieldDescription + _unit;				
			}
		}

        /// <summary>
        /// FieldFaktor
        /// </summary>
        /// <returns>float</returns>
		public float FieldFaktor {
			get {
				return _fieldFaktor;
			}
			set {
				_fieldFaktor = value;
			}
		}

        /// <summary>
        /// FieldMask
        /// </summary>
        /// <returns>string</returns>
		public string FieldMask {
			get {
				return _fieldMask;
			}
			set {
				_fieldMask = value;
			}
		}

        /// <summary>
        /// FieldMax
        /// </summary>
        /// <returns>string</returns>
		public string FieldMax {
			// Min and max are stored as strings and are neither parsed nor compared here.
			get { return _fieldMax; }
			set { _fieldMax = value; }
		}

        /// <summary>
        /// FieldMin
        /// </summary>
        /// <returns>string</returns>
		public string FieldMin {
			get { return _fieldMin; }
			set { _fieldMin = value; }
		}

        /// <summary>
        /// FieldName
        /// </summary>
        /// <returns>string</returns>
		public string FieldName {
			get { return _fieldName; }
			set { _fieldName = value; }
		}

        /// <summary>
        /// FieldShortDescription
        /// </summary>
        /// <returns>string</returns>
		public string FieldShortDescription {
			get { return _fieldShortDescription; }
			set { _fieldShortDescription = value; }
		}

        /// <summary>
        /// Field Type
        /// </summary>
        /// <returns>Type</returns>
		public Type FieldType {
			get { return _fieldType; }
			set { _fieldType = value; }
		}

        /// <summary>
        /// Field Unit
        /// </summary>
        /// <returns>string</returns>
		public string FieldUnit {
			get { return _fieldUnit; }
			set { _fieldUnit = value; }
		}

        /// <summary>
        /// Field ID
        /// </summary>
        /// <returns>Guid</returns>
		public Guid Id {
			get { return _id; }
			set { _id = value; }
		}

        /// <summary>
        /// ShowAsDefault
        /// </summary>
        /// <returns>bool</returns>
		public bool ShowAsDefault {
			get { return _showAsDefault; }
			set { _showAsDefault = value; }
		}

        /// <summary>
        /// Unit GroupID
        /// </summary>
        /// <returns>Guid</returns>
        public Guid UnitGroupID
        {
            get { return _unitGroupID; }
            set { _unitGroupID = value; }
        }
	}
}
