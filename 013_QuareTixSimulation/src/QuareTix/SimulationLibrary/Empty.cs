using QuareTix.Simulation;

namespace QuareTix.SimulationLibrary
{
	/// <summary>
	/// A component that does nothing during the simulation.
	/// </summary>
	class Empty : Component
	{
		/// <summary>Initializes a new instance of the <see cref="Empty" /> component of the type <see cref="Empty"/>.</summary>
		/// <param name="name">The name of the component.</param>
		/// <param name="info">The <see cref="SimulationInfo" /> associated with the component.</param>
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		public Empty(string name, SimulationInfo info) : base(name, info) { }

		#region SimulateTimeStep
		/// <summary>Simulates the component for the next time step.</summary>
		/// <returns>Always <see cref="SimulationStatus.Ready"/>.</returns>
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		protected internal override SimulationStatus SimulateTimeStep(ref double? requestedStepSize, ref double? requestedNextStepSize)
		{
			// Nothing to do
			return SimulationStatus.Ready;
		}

		#endregion
	}
}
