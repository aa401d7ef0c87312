using System;
using System.Globalization;
using QuareTix.Simulation;

namespace QuareTix.Simulation
{
	/// <summary>This is a typed version of a connection</summary>
	/// <seealso cref="Connection">connection</seealso>
	/// <remarks>
	/// <para><see cref="Connection{T}">connection</see> is a typed version of a <see cref="Connection">connection</see> with error checking at compile time
	/// relieving the user from a lot of runtime checks.</para>
	/// </remarks>
	public class Connection<T> : Connection
	{
		/// <summary>The value of the current time step.</summary>
		protected T newValue;

		/// <summary>The value of the previous time step.</summary>
		protected T oldValue;

		/// <summary>The initial value set from a string.</summary>
		protected T initialValue;

		/// <summary>Initializes a new instance of the <c>Connection</c> class.</summary>
		/// <param name="name">The name of the connection.</param>
		/// <param name="info">The SimulationInfo struct.</param>
		/// <param name="contendType">The <see cref="ContextType" />.</param>
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		protected internal Connection(string name, SimulationInfo info, ContextType contendType):base(name, info)
		{
			// The context decides the initial value used by Initialise when no value was set from
			// a string.
			contextType = contendType;
			dataType = typeof(T);
		}

		#region Properties
		#region OldValue
		/// <summary>Reads the old value from the context.</summary>
		/// <value>The old value stored in the context.</value>
		public T OldValue
		{
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get
			{
				return oldValue;
			}
		}
		#endregion

		#region NewValue
		/// <summary>Save a generic value into a connection.</summary>
		/// <value>The <see cref="Value"/> save to the Context.</value>
		/// <remarks>This property is used in the InquirePhase phase of the 
		/// simulation. To be sure that we are setting this value only once, we
		/// throw a exception if we try to set the value a second tiem in 
		/// the current time step. </remarks>
		public T NewValue
		{
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get
			{
				// Reading is allowed either once the value for this step is set or while an
				// iteration start value is in place, so a solver can read its own guess before the
				// step is written.
				if (!(this.NewValueAvailable || this.iterationValueAvailable))
				{
					throw new SimulationException("Trying to get the value of a connection but no new value is ready: " + name);
				}
				else
				{
					return newValue;
				}
			}
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			set
			{
				// A second write in the same step throws, except at the last step where
				// EndOfTimeStep equals StopTime; there repeated writes simply overwrite.
				if (this.NewValueAvailable && validUntil.Equals(this.Info.EndOfTimeStep) && !this.Info.EndOfTimeStep.Equals(this.Info.StopTime))
				{
					throw new SimulationException("The NewValue is already set for connection " + name);
				}
				else
				{
					newValue = value;
					// Stamping validUntil with the current step end is what later makes a second
					// write in this step fail and what Reset uses to detect a recalculation.
					validUntil = this.Info.EndOfTimeStep;
					// A real write ends any iteration in progress, so reads afterwards depend only
					// on NewValueAvailable.
					iterationValueAvailable = false;
				}
			}
		}

		#endregion
		#endregion

		#region Methods
		#region PrepareForNextStep
		/// <summary>Prepares the next step by overwriting the newValue variable.</summary>
		/// <remarks>This method is used in the simulation engine PreparePhase phase 
		/// to write the newValue into the oldValue variable.</remarks>
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		protected internal override void PrepareForNextStep()
		{
			// Copies the value of the finished step so OldValue reads it during the next step;
			// newValue is kept until it is written again.
			oldValue = newValue;
		}
		#endregion

		#region Reset
		/// <summary>The method resets the actual time step by overwriting the OldValue and the 
		/// validUntilSimulationTime variable for the current time step.</summary>
		/// <remarks>The method checks if the connection is valid for the current simulation time a 
		/// recalculation without a preparestep is called.</remarks>
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		protected internal override void Reset()
		{
			// Is the actual state a recalculation?
			if (validUntil < this.Info.EndOfTimeStep)
				newValue = oldValue;
		}
		#endregion

		#region Initialise
		/// <summary>Is used in the Initialise-phase of the simulation engine to define the 
		/// initial values of the connection.</summary>
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		protected internal override void Initialise()
		{
			// A value set from a string takes precedence over the context's initial value.
			if (initalised)
			{
				oldValue = initialValue;
				newValue = oldValue;
			}
			else
			{
				if (contextType.InitialValue != "")
				{
					// The context value is parsed with the invariant culture, so "1.5" always
					// means one and a half regardless of machine settings; a string that T cannot
					// take makes this throw.
					oldValue = (T)Convert.ChangeType(contextType.InitialValue, typeof(T), CultureInfo.InvariantCulture);
					newValue = oldValue;
				}
				else
				{
					oldValue = default(T);
					newValue = oldValue;
				}
            }

			// validUntil starts at the current simulation time, which is before the first step
			// end, so the first write of the first step is accepted.
			validUntil = Info.SimulationTime;
        }
		#endregion

		#region SetInitalValueFromString
		/// <summary>
		/// internal use for framework
		/// </summary>
		/// <param name="textValue"></param>
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		protected internal override void SetInitalValueFromString(string textValue)
		{
			// Marked as initialised only when the string converts; otherwise Initialise falls back
			// to the context value or the default.
			initalised = false;
			if (textValue.Equals(string.Empty))
			{
				// found no init value, use the context if there is one
			}
            else
			{
				try
				{
                    initialValue = (T)Convert.ChangeType(textValue, typeof(T), CultureInfo.InvariantCulture);
                    initalised = true;
                }
				catch (InvalidCastException)
				{
					// if errors occure do nothing
				}
			}
		}
		#endregion

		#region InitalValueAsString
		/// <summary>
		/// internal use for framework
		/// </summary>
		/// <returns></returns>
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		protected internal override string InitalValueAsString()
		{
			// A string-set value is reported first, then the context value, then the lower-cased
			// default of T, for example "false" for bool or "0" for double.
			if (initalised)
				return (string)Convert.ChangeType(initialValue, typeof(string), CultureInfo.InvariantCulture);
			else if (contextType.InitialValue != "")
				return contextType.InitialValue;
			else
			{
				try
				{
					T t = default(T);
					return t.ToString().ToLower();
				}
				catch (Exception) { return ""; }
			}
		}
		#endregion

		#region SetIterationStartPoint
		/// <summary>Mark the monotone iteration start point.
		/// <para>
		/// Called by the solver or by the user if the iteration should start with 
		/// the last value.
		/// </para>
		/// </summary>
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		internal void SetAsIterationStartPoint()
		{
			iterationValueAvailable = true;
		}
		#endregion

		#region PrepareForNextIteration
		/// <summary>Called by the solver to prepare for the next iteration.</summary>
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		public void PrepareForNextIteration()
		{
			// Moving validUntil back by one step size puts it before the current step end, so the
			// next NewValue write in this step is accepted and Reset treats the step as a
			// recalculation.
			validUntil -= Info.StepSize;
			iterationValueAvailable = true;
		}
		#endregion

		#region SetIterationStartValue
		/// <summary>Set a start value for the iteration.
		/// <para>
		/// Called by the solver.
		/// </para>
		/// </summary>
		/// <param name="sValue">The start value.</param>
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		public void SetIterationStartValue(T sValue)
		{
			// Written directly to the field, so no once-per-step check applies and validUntil is
			// not touched.
			newValue = sValue;
		}
		#endregion
		#endregion
	}
}
