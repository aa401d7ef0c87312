/*
 * Runs a time-stepped simulation of a plant's components and connections and writes the logged
 * values to a result file. Simulate opens the file, initialises the time controller, connections
 * and components, and writes a header. It then loops one step at a time until the controller's
 * time reaches its stop time. Each step goes through SimulateStep, which calls SimulateComponents
 * again and again to advance every component that is still behind the end of the step, hands
 * components that ask for iteration to Iterate, and reports when a component asks for a smaller
 * step. The fields requestedStepSize, proposedStepSize, nextStepSize, stopRequested and
 * componentOrder carry state between these methods within a step and across steps.
 */
using System;
using System.IO;
using System.Linq;
using System.Text;
using System.Collections.Generic;
using System.Threading;
using System.Threading.Tasks;
namespace QuareTix.Simulation
{
	internal class SimulationController
	{
		/// <summary>
		/// Pairs a component with the simulation time it has reached; the loops compare this time
		/// with the controller's EndOfStepTime to decide which components still have to run in the
		/// current step.
		/// </summary>
		class ComponentTime
		{
			
			public Component Component;
			
			public double Time;
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			public ComponentTime(Component component, double time)
			{
				this.Component = component;
				this.Time = time;
			}
		}
		
		private Plant plant;
		
		/// <summary>
		/// While false, SimulateComponents records the order in which components first succeed or
		/// step and may reorder the list. Simulate sets it after the first step. Iterate forces it
		/// true for its own duration and restores the saved value afterwards.
		/// </summary>
		private bool orderDetermined;
		
		/// <summary>
		/// Holds entries in the order they first reported Success or Step. After a pass with no
		/// progress, the remaining entries are appended and a copy replaces the caller's list.
		/// </summary>
		private List<ComponentTime> componentOrder;
		
		/// <summary>
		/// Fired once per completed step from WaitAndCheckStop; the constructor sets a no-op
		/// handler, so it is never null unless replaced by null.
		/// </summary>
		internal SimStepDelegate OnSimStep;
		
		private TimeController timeController;
		
		/// <summary>
		/// Filled by a component through SimulateTimeStep; during a reduction retry it is passed to
		/// ReduceStepSize once and then cleared.
		/// </summary>
		private double? requestedStepSize;
		
		/// <summary>
		/// Cleared before each SimulateTimeStep call in SimulateComponents, so it holds only the
		/// latest component's proposal; the smallest proposal is kept in nextStepSize.
		/// </summary>
		private double? proposedStepSize;
		
		/// <summary>
		/// Smallest step size proposed during the step. After time advances it caps the next step
		/// size and is cleared. A requested reduction sets it to LogInterval so the step grows back
		/// afterwards.
		/// </summary>
		private double? nextStepSize;
		
		/// <summary>
		/// Iterate throws when its round counter, which starts at 1, reaches this value; with the
		/// default of 10, the ninth Step result in one iteration throws.
		/// </summary>
		private int maxIterations;
		
		/// <summary>
		/// Set when a component returns StopSimulation. Every loop checks it after a pass and
		/// unwinds, and Simulate then marks the plant as stopped by a component, logs and closes
		/// the file.
		/// </summary>
		private bool stopRequested;
		
		/// <summary>
		/// Collects log lines between flushes; FlushLog writes it out and replaces it.
		/// </summary>
		private StringBuilder logBuffer;
		
		public string ResultFilePath;
		
		private FileStream fileStream;
		
		private BufferedStream bufferedStream;
		
		private StreamWriter writer;
		
		/// <summary>
		/// Millisecond counters that SimulateComponents adds to around its bookkeeping and
		/// component calls; Simulate zeroes them at the start of each run.
		/// </summary>
		private long[] stepTimings;
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		public void Simulate(Plant p)
		{
			int num = Environment.TickCount;
			// If an old result file cannot be deleted, the code waits 100 ms and appends a suffix
			// and a random number to the path, so this run writes a separate file.
			if (File.Exists(this.ResultFilePath))
			{
				try
				{
					File.Delete(this.ResultFilePath);
				}
				catch (Exception)
				{
					Thread.Sleep(100);
					this.ResultFilePath += HiddenStrings.HiddenStringTable.Get(2318) + new Random().NextDouble().ToString();
				}
			}
			// Append mode creates the file when the delete above succeeded or the path was
			// changed.
			this.fileStream = new FileStream(this.ResultFilePath, FileMode.Append);
			this.bufferedStream = new BufferedStream(this.fileStream);
			this.writer = new StreamWriter(this.bufferedStream);
			// Any exception from here on closes the writer chain before it is rethrown, so
			// buffered log text still reaches the file.
			try
			{
			this.plant = p;
			this.orderDetermined = false;
			this.componentOrder = new List<ComponentTime>();
			this.stopRequested = false;
			List<ComponentTime> componentTimes = new List<ComponentTime>();
			this.timeController = p.Info.timeInfos;
			// Must run before the loop below, which seeds every component's entry with the
			// controller's current time.
			this.timeController.Initialise();
			foreach (Connection connection in this.plant.Connections)
			{
				connection.Initialise();
			}
			foreach (Component component in this.plant.Components)
			{
				component.Initialise();
			}
			foreach (Component plantComponent in this.plant.Components)
			{
				componentTimes.Add(new ComponentTime(plantComponent, this.timeController.Time));
			}
			this.WriteHeader();
			// One label per timed phase; phaseDurations has a slot for each, and slots 0 to 7 are
			// filled in order by the step loop.
			string[] array = new string[]
			{
				HiddenStrings.HiddenStringTable.Get(2324),
				HiddenStrings.HiddenStringTable.Get(2340),
				HiddenStrings.HiddenStringTable.Get(2360),
				HiddenStrings.HiddenStringTable.Get(2382),
				HiddenStrings.HiddenStringTable.Get(2392),
				HiddenStrings.HiddenStringTable.Get(2414),
				HiddenStrings.HiddenStringTable.Get(2456),
				HiddenStrings.HiddenStringTable.Get(2474)
			};
			double[] phaseDurations = new double[array.Length];
			int num2 = phaseDurations.Length - 1;
			for (int i = 0; i <= num2; i++)
			{
				phaseDurations[i] = 0.0;
			}
			// Component names in list order; they are refreshed after the first step because
			// SimulateComponents may reorder componentTimes then.
			string[] array2 = new string[componentTimes.Count];
			double[] componentDurations = new double[componentTimes.Count];
			int num3 = componentTimes.Count - 1;
			for (int i = 0; i <= num3; i++)
			{
				array2[i] = componentTimes.ElementAt(i).Component.Name;
				componentDurations[i] = 0.0;
			}
			this.stepTimings = new long[5];
			num3 = this.stepTimings.Length - 1;
			for (int i = 0; i <= num3; i++)
			{
				this.stepTimings[i] = 0L;
			}
			// One pass per time step. As a do-while it runs at least one step even when the time
			// already equals the stop time.
			do
			{
				num = Environment.TickCount;
				foreach (ComponentTime entry in componentTimes)
				{
					entry.Component.InitStates();
				}
				phaseDurations[0] += (double)(Environment.TickCount - num);
				num = Environment.TickCount;
				// True means some component asked for a smaller step and the step must be retried.
				bool reduceStep = this.SimulateStep(ref componentTimes, componentDurations);
				if (!this.orderDetermined)
				{
					num3 = componentTimes.Count - 1;
					for (int i = 0; i <= num3; i++)
					{
						array2[i] = componentTimes.ElementAt(i).Component.Name;
					}
				}
				this.orderDetermined = true;
				phaseDurations[1] += (double)(Environment.TickCount - num);
				num = Environment.TickCount;
				if (this.stopRequested)
				{
					p.Info.SimulationStoppedByComponent = true;
					this.LogCurrentValues();
					this.CloseResultFile();
					return;
				}
				else
				{
					phaseDurations[2] += (double)(Environment.TickCount - num);
					num = Environment.TickCount;
					while (reduceStep)
					{
						// The copy shares the same ComponentTime objects, so restoring it on
						// failure restores the list order, not the times written during the failed
						// attempt.
						List<ComponentTime> backup = new List<ComponentTime>(componentTimes);
						foreach (Connection stepConnection in this.plant.Connections)
						{
							stepConnection.Reset();
							stepConnection.PrepareForNextStep();
						}
						foreach (ComponentTime resetEntry in componentTimes)
						{
							// Only components still behind the end of the step are reset; those
							// that already reached it keep their state. The check runs before the
							// step is shrunk.
							if (resetEntry.Time < this.timeController.EndOfStepTime)
							{
								resetEntry.Component.Reset(0);
							}
						}
						this.nextStepSize = default(double?);
						// A specific requested size is applied once and then cleared.
						if (this.requestedStepSize != null)
						{
							this.nextStepSize = new double?(this.timeController.LogInterval);
							this.timeController.ReduceStepSize((double)this.requestedStepSize);
							this.requestedStepSize = default(double?);
						}
						else
						{
							this.timeController.ReduceStepSize();
						}
						reduceStep = this.SimulateStep(ref componentTimes, componentDurations);
						if (reduceStep)
						{
							// A failed retry puts the earlier order back before the loop shrinks
							// the step again.
							componentTimes = new List<ComponentTime>(backup);
						}
					}
					phaseDurations[3] += (double)(Environment.TickCount - num);
					num = Environment.TickCount;
					if (this.stopRequested)
					{
						p.Info.SimulationStoppedByComponent = true;
						this.LogCurrentValues();
						this.CloseResultFile();
						return;
					}
					else
					{
						phaseDurations[4] += (double)(Environment.TickCount - num);
						num = Environment.TickCount;
						// PrepareConnection runs on several threads at once; a connection without
						// a new value makes it throw SimulationWarning, which Parallel.ForEach
						// surfaces wrapped in an AggregateException.
						Parallel.ForEach<Connection>(this.plant.Connections, new Action<Connection>(this.PrepareConnection));
						phaseDurations[5] += (double)(Environment.TickCount - num);
						num = Environment.TickCount;
						this.timeController.TimePlusOneTimeStep();
						// With LogAllTimes set, every step is logged. Otherwise only steps that
						// land after the start on an exact multiple of LogInterval, or at or past
						// the stop time, are logged.
						if (this.plant.Info.LogAllTimes)
						{
							this.LogCurrentValues();
							if (this.WaitAndCheckStop())
							{
								this.CloseResultFile();
								return;
							}
						}
						else
						{
							if (this.timeController.Time == this.timeController.StartTime)
							{
								this.timeController.ClearLoggings();
							}
							// Example: StartTime 0 and LogInterval 3600 log at 3600 and 7200 but
							// not at 5400. The remainder test uses exact equality, so the time
							// must land exactly on a multiple.
							if (this.timeController.Time > this.timeController.StartTime && ((this.timeController.Time - this.timeController.StartTime) % this.timeController.LogInterval == 0.0 || this.timeController.Time >= this.timeController.StopTime))
							{
								this.LogCurrentValues();
							}
							if (this.WaitAndCheckStop())
							{
								this.CloseResultFile();
								return;
							}
						}
						phaseDurations[6] += (double)(Environment.TickCount - num);
						num = Environment.TickCount;
						// Chooses the next step size. If no component is ahead of the current
						// time, the step is raised toward LogInterval. Otherwise it is limited by
						// the nearest component time ahead, looking at most 7200 beyond the
						// current time.
						if (componentTimes.All(this.HasReachedCurrentTime))
						{
							this.timeController.RaiseStepSize(this.timeController.LogInterval);
						}
						else if (!this.nextStepSize.HasValue)
						{
							// Example: Time 1000 with components at 1500 and 4000 gives a horizon
							// of 1500, so RaiseStepSize gets 500 and may return a proposal through
							// nextStepSize.
							double horizon = this.timeController.Time + 7200.0;
							foreach (ComponentTime horizonEntry in componentTimes)
							{
								if (horizonEntry.Time < horizon && horizonEntry.Time > this.timeController.Time)
								{
									horizon = horizonEntry.Time;
								}
							}
							this.timeController.RaiseStepSize(out this.nextStepSize, horizon - this.timeController.Time);
						}
						else
						{
							// Example: proposal 900, Time 1000 and nearest component ahead at 1500
							// give min(900, 500) = 500.
							double stepSize = (double)this.nextStepSize;
							double horizon = this.timeController.Time + 7200.0;
							foreach (ComponentTime horizonEntry in componentTimes)
							{
								if (horizonEntry.Time < horizon && horizonEntry.Time > this.timeController.Time)
								{
									horizon = horizonEntry.Time;
								}
							}
							stepSize = Math.Min(stepSize, horizon - this.timeController.Time);
							this.timeController.RaiseStepSize(stepSize);
							this.nextStepSize = default(double?);
						}
						phaseDurations[7] += (double)(Environment.TickCount - num);
						num = Environment.TickCount;
					}
				}
			} while (this.timeController.Time < this.timeController.StopTime);
			}
			catch (Exception)
			{
				this.CloseResultFile();
				throw;
			}
			this.CloseResultFile();
		}
		/// <summary>
		/// Writes pending log text, then closes the writer, the buffered stream and the file stream
		/// in that order; Simulate calls it on each of its exit paths.
		/// </summary>
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		private void CloseResultFile()
		{
			this.FlushLog();
			this.writer.Close();
			this.bufferedStream.Close();
			this.fileStream.Close();
		}
		/// <summary>
		/// Sleeps in one-second slices while Pause is set and Stop is not, then fires OnSimStep and
		/// returns Stop so Simulate can close the file and return.
		/// </summary>
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		private bool WaitAndCheckStop()
		{
			while (this.plant.Info.Pause && !this.plant.Info.Stop)
			{
				Thread.Sleep(1000);
			}
			this.OnSimStep();
			return this.plant.Info.Stop;
		}
		/// <summary>
		/// Appends one line made of the time controller's text, a separator, each logging
		/// component's text and a terminator. The components to log are chosen on the first call
		/// from those with HasLogValues and cached on the plant.
		/// </summary>
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		private void LogCurrentValues()
		{
			this.logBuffer.Append(this.timeController.Logging() + HiddenStrings.HiddenStringTable.Get(2494));
			if (this.plant.LogComponents == null)
			{
				this.plant.LogComponents = new List<Component>();
				foreach (Component component in this.plant.Components)
				{
					if (component.HasLogValues())
					{
						this.plant.LogComponents.Add(component);
					}
				}
			}
			foreach (Component logComponent in this.plant.LogComponents)
			{
				this.logBuffer.Append(logComponent.Logging());
			}
			this.logBuffer.Append(HiddenStrings.HiddenStringTable.Get(2500));
			// Flushes when the whole number of simulated hours is a multiple of 24, for example
			// 86400 s gives 24 and flushes while 90000 s gives 25 and does not; every log in the
			// first hour also flushes. The checked cast throws OverflowException if the hour count
			// exceeds the int range.
			if (checked((int)(this.plant.Info.SimulationTime / 3600.0)) % 24 == 0)
			{
				this.FlushLog();
			}
		}
		/// <summary>
		/// Writes two header rows, names then units. Both rows walk components, state variables and
		/// ports in the same order with the same LogThis filter, so the unit row matches the name
		/// row entry for entry.
		/// </summary>
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		private void WriteHeader()
		{
			StringBuilder stringBuilder = new StringBuilder();
			stringBuilder.Append(HiddenStrings.HiddenStringTable.Get(2506));
			foreach (Component component in this.plant.Components)
			{
				foreach (StateVariable stateVariable in component.StateVariables)
				{
					if (stateVariable.LogThis)
					{
						stringBuilder.Append(stateVariable.FullName + HiddenStrings.HiddenStringTable.Get(2520));
					}
				}
				foreach (Port port in component.Ports)
				{
					if (port.LogThis)
					{
						stringBuilder.Append(port.FullName + HiddenStrings.HiddenStringTable.Get(2526));
					}
				}
			}
			stringBuilder.Append(HiddenStrings.HiddenStringTable.Get(2532));
			foreach (Component unitComponent in this.plant.Components)
			{
				foreach (StateVariable unitVariable in unitComponent.StateVariables)
				{
					if (unitVariable.LogThis)
					{
						stringBuilder.Append(unitVariable.Unit + HiddenStrings.HiddenStringTable.Get(2540));
					}
				}
				foreach (Port unitPort in unitComponent.Ports)
				{
					if (unitPort.LogThis)
					{
						// Port units come from the port's context, not from the port itself.
						stringBuilder.Append(unitPort.Context.Unit + HiddenStrings.HiddenStringTable.Get(2546));
					}
				}
			}
			stringBuilder.Append(HiddenStrings.HiddenStringTable.Get(2552));
			this.writer.Write(stringBuilder.ToString());
		}
		/// <summary>
		/// Writes the buffered text and starts a fresh builder, so nothing is written twice.
		/// </summary>
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		private void FlushLog()
		{
			this.writer.Write(this.logBuffer.ToString());
			this.logBuffer = new StringBuilder();
		}
		/// <summary>
		/// Advances all entries to EndOfStepTime. Each round repeats SimulateComponents while it
		/// makes progress, up to 50 passes per component (4 components allow 200). It returns true
		/// at once if any component asked for a reduction. It throws if the pass limit is hit or if
		/// nothing progressed while entries remain behind with no iteration request. Otherwise each
		/// iterating component is resolved through Iterate before the next round.
		/// </summary>
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		private bool SimulateStep(ref List<ComponentTime> componentTimes, double[] componentDurations)
		{
			List<Component> list = new List<Component>();
			List<Component> list2 = new List<Component>();
			while (componentTimes.Any(this.IsBeforeEndOfStep) && !this.stopRequested)
			{
				bool flag = true;
				int num = componentTimes.Count * 50;
				int num2 = 0;
				while (flag && num2 < num)
				{
					flag = this.SimulateComponents(ref componentTimes, ref list, ref list2, componentDurations);
					num2++;
					if (this.stopRequested)
					{
						return false;
					}
				}
				if (list2.Any<Component>())
				{
					return true;
				}
				// The pass limit was reached; the message lists every component still behind the
				// end of the step with its time.
				if (num2 == num)
				{
					StringBuilder stringBuilder = new StringBuilder();
					stringBuilder.Append(HiddenStrings.HiddenStringTable.Get(2558) + num.ToString() + HiddenStrings.HiddenStringTable.Get(2692) + this.timeController.Time.ToString() + HiddenStrings.HiddenStringTable.Get(2738) + this.timeController.StepSize.ToString() + HiddenStrings.HiddenStringTable.Get(2756));
					foreach (ComponentTime entry in componentTimes)
					{
						if (entry.Time < this.timeController.EndOfStepTime)
						{
							stringBuilder.Append(entry.Component.Name + HiddenStrings.HiddenStringTable.Get(2828) + entry.Time.ToString() + HiddenStrings.HiddenStringTable.Get(2852));
						}
					}
					throw new SimulationException(stringBuilder.ToString());
				}
				// No pass progressed, yet entries remain behind with nothing waiting to iterate or
				// reduce, so the step cannot finish.
				if (componentTimes.Any(this.IsUnfinished) && list2.Count <= 0 && list.Count <= 0 && !this.stopRequested)
				{
					StringBuilder messageBuilder = new StringBuilder();
					messageBuilder.Append(HiddenStrings.HiddenStringTable.Get(2858) + this.timeController.Time.ToString() + HiddenStrings.HiddenStringTable.Get(2914) + this.timeController.StepSize.ToString() + HiddenStrings.HiddenStringTable.Get(2932));
					foreach (ComponentTime unfinished in componentTimes.Where(this.IsIncomplete))
					{
						messageBuilder.Append(unfinished.Component.Name + HiddenStrings.HiddenStringTable.Get(3040) + unfinished.Component.ToString() + HiddenStrings.HiddenStringTable.Get(3064));
					}
					throw new SimulationException(messageBuilder.ToString());
				}
				foreach (Component current in list)
				{
					List<ComponentTime> list3 = new List<ComponentTime>();
					foreach (ComponentTime current2 in componentTimes)
					{
						// The iteration works only on components still behind the step end and
						// excludes every component that is itself waiting to iterate.
						if (current2.Time < this.timeController.EndOfStepTime && !list.Contains(current2.Component))
						{
							list3.Add(current2);
						}
					}
					this.Iterate(current, ref list3, componentDurations);
					if (this.stopRequested)
					{
						return false;
					}
					foreach (ComponentTime current3 in list3)
					{
						foreach (ComponentTime current4 in componentTimes)
						{
							// Times are copied back by matching names; if two components share a
							// name, only the first matching entry is updated.
							if (current3.Component.Name.Equals(current4.Component.Name))
							{
								current4.Time = current3.Time;
								break;
							}
						}
					}
				}
				list.Clear();
			}
			return false;
		}
		/// <summary>
		/// Makes one pass over the list in its current order, calling SimulateTimeStep on each
		/// component that is before the step end and not already iterating or reducing. It returns
		/// true if any call reported Success, Step or RequestTimeStepReduction. Success moves the
		/// entry's time to the step end, while Step leaves the time as it was but still counts as
		/// progress. RequestIteration adds the component to the iterating list without counting as
		/// progress.
		/// </summary>
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		private bool SimulateComponents(ref List<ComponentTime> componentTimes, ref List<Component> iterating, ref List<Component> reducing, double[] componentDurations)
		{
			bool flag = false;
			int num = -1;
			foreach (ComponentTime current in componentTimes)
			{
				long num2 = (long)Environment.TickCount;
				Component component = current.Component;
				double time = current.Time;
				num++;
				this.stepTimings[0] += (long)(Environment.TickCount - num2);
				num2 = (long)Environment.TickCount;
				if (this.timeController.BeforeEndOfStep(time) && !iterating.Contains(component) && !reducing.Contains(component))
				{
					this.proposedStepSize = default(double?);
					this.stepTimings[1] += (long)(Environment.TickCount - num2);
					num2 = (long)Environment.TickCount;
					long num3 = (long)Environment.TickCount;
					SimulationStatus simulationStatus = component.SimulateTimeStep(ref this.requestedStepSize, ref this.proposedStepSize);
					componentDurations[num] += (double)(Environment.TickCount - num3);
					this.stepTimings[2] += (long)(Environment.TickCount - num2);
					num2 = (long)Environment.TickCount;
					if (this.proposedStepSize != null)
					{
						double? proposed = this.proposedStepSize;
						double? next = this.nextStepSize;
						// Keeps the smallest proposal: with nextStepSize 600, a proposal of 300
						// replaces it and 900 does not; any proposal is taken when nextStepSize is
						// empty.
						if ((double)proposed.GetValueOrDefault() < (double)next.GetValueOrDefault() && proposed != null && next != null || this.nextStepSize == null)
						{
							this.nextStepSize = this.proposedStepSize;
						}
					}
					if (simulationStatus != SimulationStatus.Index)
					{
						if (simulationStatus == SimulationStatus.Success)
						{
							current.Time = this.timeController.EndOfStepTime;
							if (!this.orderDetermined && !this.componentOrder.Contains(current))
							{
								this.componentOrder.Add(current);
							}
							flag = true;
						}
						else if (simulationStatus == SimulationStatus.Step)
						{
							if (!this.orderDetermined && !this.componentOrder.Contains(current))
							{
								this.componentOrder.Add(current);
							}
							flag = true;
						}
						else
						{
							if (simulationStatus == SimulationStatus.RequestTimeStepReduction)
							{
								reducing.Add(component);
								flag = true;
								// At the minimum step size, the exception is thrown only if
								// ExceptionHandling.Throw allows this type; otherwise the
								// reduction request stays in place.
								if (!this.timeController.CanReduceStepSize)
								{
									SimulationException stepException = new SimulationException(HiddenStrings.HiddenStringTable.Get(3070) + component.Name + HiddenStrings.HiddenStringTable.Get(3094) + this.timeController.MinStepSize.ToString() + HiddenStrings.HiddenStringTable.Get(3230) + this.timeController.Time.ToString() + HiddenStrings.HiddenStringTable.Get(3276) + this.timeController.StepSize.ToString() + HiddenStrings.HiddenStringTable.Get(3294));
									if (ExceptionHandling.Throw(typeof(SimulationException)))
									{
										throw stepException;
									}
								}
							}
							if (simulationStatus == SimulationStatus.RequestIteration)
							{
								iterating.Add(component);
							}
							else
							{
								if (simulationStatus == SimulationStatus.EndIterationProcessAndStep || simulationStatus == SimulationStatus.EndIterationProcessAndSuccess)
								{
									new SimulationException(HiddenStrings.HiddenStringTable.Get(3302) + component.Name + HiddenStrings.HiddenStringTable.Get(3326) + this.timeController.Time.ToString() + HiddenStrings.HiddenStringTable.Get(3476) + this.timeController.StepSize.ToString() + HiddenStrings.HiddenStringTable.Get(3494));
								}
								if (simulationStatus == SimulationStatus.StopSimulation)
								{
									this.stopRequested = true;
									return false;
								}
							}
						}
					}
				}
			}
			// The first time a pass makes no progress before the order is fixed, the entries not
			// yet recorded are appended and the caller's list is replaced with this order. This is
			// why componentTimes is passed by ref.
			if (!flag && !this.orderDetermined)
			{
				foreach (ComponentTime current2 in componentTimes)
				{
					if (!this.componentOrder.Contains(current2))
					{
						this.componentOrder.Add(current2);
					}
				}
				List<ComponentTime> list = new List<ComponentTime>();
				foreach (ComponentTime current5 in this.componentOrder)
				{
					list.Add(current5);
				}
				componentTimes = list;
			}
			return flag;
		}
		/// <summary>
		/// Repeats a step for a component that asked for iteration until that component accepts the
		/// result. It snapshots that component, the pending components, their times and the
		/// connections that have no new value, then prepares the iteration ports. In each round it
		/// runs the pending components until no pass progresses (nested iterations recurse), then
		/// calls the iterating component. Step restores every snapshot and tries again; either
		/// EndIterationProcess status ends the loop. Every return gives false.
		/// </summary>
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		private bool Iterate(Component iterationComponent, ref List<ComponentTime> pending, double[] componentDurations)
		{
			bool flag = this.orderDetermined;
			this.orderDetermined = true;
			// Connections without a value before the iteration are emptied again on each retry.
			List<Connection> list = this.plant.Connections.Where(SimulationController.HasNoNewValue).ToList<Connection>();
			int num = iterationComponent.RememberState();
			List<int> list2 = pending.Select(SimulationController.RememberComponentState).ToList<int>();
			List<double> startTimes = pending.Select(pendingEntry => pendingEntry.Time).ToList<double>();
			foreach (IIterationPort current in iterationComponent.IterationPorts)
			{
				current.PrepareConnectionForIteration();
			}
			bool finished = false;
			int num3 = 1;
			List<Component> list3 = new List<Component>();
			do
			{
				list3.Clear();
				List<Component> list4 = new List<Component>();
				bool flag2;
				do
				{
					flag2 = this.SimulateComponents(ref pending, ref list3, ref list4, componentDurations);
					if (this.stopRequested)
					{
						return false;
					}
				}
				while (flag2);
				// A reduction request cannot be handled inside an iteration, so it always throws.
				if (list4.Count > 0)
				{
					throw new SimulationException(HiddenStrings.HiddenStringTable.Get(3502));
				}
				foreach (Component current2 in list3)
				{
					List<ComponentTime> list5 = new List<ComponentTime>();
					foreach (ComponentTime current3 in pending)
					{
						if (current3.Time < this.timeController.EndOfStepTime && !list3.Contains(current3.Component))
						{
							list5.Add(current3);
						}
					}
					this.Iterate(current2, ref list5, componentDurations);
					if (this.stopRequested)
					{
						return false;
					}
					foreach (ComponentTime current4 in list5)
					{
						foreach (ComponentTime current5 in pending)
						{
							if (current4.Component.Name.Equals(current5.Component.Name))
							{
								current5.Time = current4.Time;
								break;
							}
						}
					}
				}
				list3.Clear();
				SimulationStatus simulationStatus = iterationComponent.SimulateTimeStep(ref this.requestedStepSize, ref this.proposedStepSize);
				if (this.proposedStepSize != null)
				{
					double? proposed = this.proposedStepSize;
					double? next = this.nextStepSize;
					if ((double)proposed.GetValueOrDefault() < (double)next.GetValueOrDefault() && proposed != null && next != null || this.nextStepSize == null)
					{
						this.nextStepSize = this.proposedStepSize;
					}
				}
				if (simulationStatus == SimulationStatus.Step)
				{
					List<ComponentTime> list6 = new List<ComponentTime>();
					int num4 = 0;
					foreach (ComponentTime current6 in pending)
					{
						list6.Add(current6);
						current6.Component.Reset(list2[num4]);
						current6.Time = startTimes[num4];
						num4++;
					}
					pending = list6;
					iterationComponent.Reset(num);
					foreach (Connection current7 in list)
					{
						current7.EmptyValue();
					}
					foreach (IIterationPort current8 in iterationComponent.IterationPorts)
					{
						current8.PrepareConnectionForIteration();
					}
					num3++;
					// The counter starts at 1, so with maxIterations 10 the ninth Step result
					// throws instead of starting a tenth round.
					if (num3 == this.maxIterations)
					{
						throw new SimulationException(HiddenStrings.HiddenStringTable.Get(3594) + this.timeController.Time.ToString());
					}
				}
				else if (simulationStatus == SimulationStatus.EndIterationProcessAndStep)
				{
					finished = true;
				}
				else if (simulationStatus == SimulationStatus.EndIterationProcessAndSuccess)
				{
					// Adding an entry at the step end lets the caller's name-matching copy-back
					// set this component's own time to the end of the step.
					pending.Add(new ComponentTime(iterationComponent, this.timeController.EndOfStepTime));
					finished = true;
				}
				else
				{
					if (simulationStatus == SimulationStatus.StopSimulation)
					{
						this.stopRequested = true;
						return false;
					}
					if (simulationStatus == SimulationStatus.RequestTimeStepReduction)
					{
						throw new SimulationException(HiddenStrings.HiddenStringTable.Get(3686) + iterationComponent.Name + HiddenStrings.HiddenStringTable.Get(3710) + this.timeController.MinStepSize.ToString() + HiddenStrings.HiddenStringTable.Get(3806) + this.timeController.Time.ToString() + HiddenStrings.HiddenStringTable.Get(3852) + this.timeController.StepSize.ToString() + HiddenStrings.HiddenStringTable.Get(3870));
					}
					// The warning is thrown only if ExceptionHandling allows it. Otherwise the
					// loop runs another round without restoring the snapshots.
					if (simulationStatus == SimulationStatus.Index)
					{
						SimulationWarning warning = new SimulationWarning(HiddenStrings.HiddenStringTable.Get(3878) + iterationComponent.Name + HiddenStrings.HiddenStringTable.Get(3980) + this.timeController.Time.ToString() + HiddenStrings.HiddenStringTable.Get(4004) + this.timeController.StepSize.ToString() + HiddenStrings.HiddenStringTable.Get(4022));
						if (ExceptionHandling.Throw(typeof(SimulationWarning)))
						{
							throw warning;
						}
					}
					if (simulationStatus == SimulationStatus.RequestIteration)
					{
						throw new SimulationException(HiddenStrings.HiddenStringTable.Get(4070) + iterationComponent.Name + HiddenStrings.HiddenStringTable.Get(4102) + this.timeController.Time.ToString() + HiddenStrings.HiddenStringTable.Get(4216) + this.timeController.StepSize.ToString() + HiddenStrings.HiddenStringTable.Get(4234));
					}
				}
			}
			while (!finished);
			this.orderDetermined = flag;
			return false;
		}
		/// <summary>
		/// Sets the no-op step handler, an iteration limit of 10, an empty log buffer and the
		/// default result path.
		/// </summary>
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		public SimulationController()
		{
			this.OnSimStep = new SimStepDelegate(SimulationController.IgnoreSimStep);
			this.maxIterations = 10;
			this.logBuffer = new StringBuilder();
			this.ResultFilePath = HiddenStrings.HiddenStringTable.Get(4242);
		}
		/// <summary>
		/// Runs once per connection, in parallel, after each step; a connection without a new value
		/// stops the step with a SimulationWarning.
		/// </summary>
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		private void PrepareConnection(Connection connection)
		{
			if (!connection.NewValueAvailable)
			{
				throw new SimulationWarning(HiddenStrings.HiddenStringTable.Get(4302) + connection.Name + HiddenStrings.HiddenStringTable.Get(4328) + this.timeController.Time.ToString() + HiddenStrings.HiddenStringTable.Get(4372));
			}
			connection.PrepareForNextStep();
		}
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		private bool HasReachedCurrentTime(ComponentTime entry)
		{
			return entry.Time <= this.timeController.Time;
		}
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		private bool IsUnfinished(ComponentTime entry)
		{
			return entry.Time < this.timeController.EndOfStepTime;
		}
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		private bool IsIncomplete(ComponentTime entry)
		{
			return entry.Time < this.timeController.EndOfStepTime;
		}
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		private bool IsBeforeEndOfStep(ComponentTime entry)
		{
			return entry.Time < this.timeController.EndOfStepTime;
		}
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		private static bool HasNoNewValue(Connection connection)
		{
			return !connection.NewValueAvailable;
		}
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		private static int RememberComponentState(ComponentTime entry)
		{
			return entry.Component.RememberState();
		}
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		private static void IgnoreSimStep()
		{
		}
	}
}
