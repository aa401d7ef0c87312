using System.Runtime.InteropServices;
using QuareTix.Database.Model.AirCollector;
using QuareTix.Database.Interfaces;

namespace QuareTix.Database {
	/// <summary>
	/// Repository for air collector objects.
	/// </summary>
	/// <remarks>
	/// This repository is compatible with COM clients.
	/// </remarks>
	[ComVisible(true)]
	public class AirCollectorRepositoryCOM : ProductRepositoryCOM {
		private readonly IAirCollectorRepository _repository;

		public AirCollectorRepositoryCOM(IAirCollectorRepository repository)
			: base(repository) {
			// Kept separately from the base reference because the base only knows the general
			// product repository interface.
			_repository = repository;
		}

		public Luftkollektorart GetAircollectorType(string aircollectorTypeName) {
			return _repository.GetAircollectorType(aircollectorTypeName);
		}
	}
}
