using System.Collections;
using System.Runtime.InteropServices;
using System.Linq;
using QuareTix.Database.Model.Collector;
using QuareTix.Database.Interfaces;

namespace QuareTix.Database {
	/// <summary>
	/// Repository for collector objects.
	/// </summary>
	/// <remarks>
	/// This repository is compatible with COM clients.
	/// </remarks>
	[ComVisible(true)]
	public class CollectorRepositoryCOM : ProductRepositoryCOM {
		private readonly ICollectorRepository _repository;

		public CollectorRepositoryCOM(ICollectorRepository repository) : base(repository) {
			_repository = repository;
		}

		/// <summary>
		/// Gets all reference area elements contained in the repository.
		/// </summary>
		/// <returns>Returns all reference area elements as ArrayList.</returns>
		public ArrayList GetAllReferenceAreaElements() {
			// ToArray copies the list, so the ArrayList handed to COM clients is detached from the
			// repository's list.
			return new ArrayList(_repository.GetAllReferenceAreaElements().ToArray());
		}

		/// <summary>
		/// Gets a reference area by name.
		/// </summary>
		/// <param name="referenceAreaName">The name of the reference area to be found.</param>
		/// <returns>Returns a reference area by the specified name. Otherwise null.</returns>
		public Bezugsflaechenart GetReferenceArea(string referenceAreaName) {
			return _repository.GetReferenceArea(referenceAreaName);
		}

		/// <summary>
		/// Sets if the collector works with drainback filling or not.
		/// </summary>
		/// <value>
		///   <c>true</c> if the collector works with drainback filling; otherwise, <c>false</c>.
		/// </value>
		public bool Drainback {
			// Passes straight through, so the flag lives in the wrapped repository and is shared
			// by every wrapper around that instance.
			set { _repository.Drainback = value; }
			get { return _repository.Drainback; }
		}
	}
}
