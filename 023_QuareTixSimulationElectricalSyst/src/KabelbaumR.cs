/*
 * Simulates a harness of resistive lines fed by one input voltage, solving line voltages and
 * currents by fixed-point iteration with the LeitungR subcomponents. Initialise gathers those
 * subcomponents and sizes the arrays. Each time step first takes the input voltage, then
 * repeatedly reads every line's current, recomputes each line's voltage and the energy lost, and
 * hands the voltages back. The step completes, publishing the summed current, only once every
 * voltage changes by less than epsLim relative to the previous pass and at least one repeat pass
 * has run.
 */
using System; using System.Collections.Generic; using QuareTix.Simulation;
using QuareTix.SimulationLibrary;

namespace QuareTix.SimulationElectricalSystems
{
  public class KabelbaumR : Component
  {
    List<LeitungR> leitungen = new List<LeitungR>();
    /// <summary>
    /// Ik0 holds the voltages from the latest pass and Ik1 those of the pass before; QuantityCheck
    /// compares the two.
    /// </summary>
    double[] Ik0;
    double[] Ik1;
    double[] I;
    double sumI;
    double Uin;
    double deltaPowerloss;
    /// <summary>
    /// Relative tolerance: a voltage must change by under 0.2% between passes.
    /// </summary>
    double epsLim = 0.002;
    /// <summary>
    /// Set at the start of each time step so that the first pass, whose Ik1 still holds the
    /// previous step's values, can never end the step.
    /// </summary>
    bool iterationStep = false;

    public Port<double> InU0 = null;
    public Port<double> OutI0 = null;
    public SumPort Ever;
    
    
    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
    public KabelbaumR(string name, SimulationInfo info)
      : base(name, info)
    {
      InU0 = new Port<double>(this, "InU0", info, VoltageContext.Instance, PortClassification.Input);
      OutI0 = new Port<double>(this, "OutI0", info, CurrentContext.Instance, PortClassification.Output);
      Ever = new SumPort(this, "Ever", info, EnergyContext.Instance, PortClassification.Output);
    }

    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
    void CalcU()
    {
      for (int i = 0; i < leitungen.Count; i++)
      {
        Ik0[i] = Uin + leitungen[i].Rp.Value * I[i];

        for (int j = 0; j < leitungen.Count; j++)
        {
          double sumRs = 0.0;

          for (int k = 0; k < System.Math.Min(i, j); k++)
          {
            sumRs = sumRs + leitungen[k].Rs.Value;
          }

          Ik0[i] = Ik0[i] + sumRs * I[j];
        }
      }

      sumI = 0;
      for (int i = 0; i < leitungen.Count; i++)
        sumI += I[i];
    }

    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
    void CalcDeltaPowerloss()
    {
      deltaPowerloss = 0.0;

      for (int i = 0; i < leitungen.Count; i++)
      {
        deltaPowerloss = deltaPowerloss + System.Math.Pow(I[i], 2) * (leitungen[i].Rs.Value + leitungen[i].Rp.Value);
      }

      // Multiplying power by the step size gives Ever the energy for this step.
      Ever.NewValue = deltaPowerloss * info.StepSize;
    }

    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
    bool QuantityCheck()
    {
      bool allFulfilled = true;
      double eps;

      for (int i = 0; i < Ik0.Length; i++)
      {       
        eps = System.Math.Abs((Ik0[i] - Ik1[i])/Ik0[i]);

        allFulfilled = allFulfilled && (eps < epsLim);        
      }

      return allFulfilled;
    }

    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
    protected override SimulationStatus SimulateTimeStep(ref double? requestedStepSize, ref double? requestedNextStepSize)
    {
      SimulationStatus step = SimulationStatus.Ok;

      switch (loop)
      {
        case 0:
          if (InU0.NewValueAvailable)
          {
            Uin = InU0.NewValue;

            for (int i = 0; i < leitungen.Count; i++)
              leitungen[i].OutU.SetIterationStartValue(Uin);

            iterationStep = true;
            loop++;
            step = SimulationStatus.IterationStarted;
          }

          break;
        case 1:
          bool InputISet = true;
          for (int i = 0; i < leitungen.Count; i++)
          {
            if (!leitungen[i].InI.NewValueAvailable)
            {
              InputISet = false;
              break;
            }
          }

          if (InputISet)
          {
            for (int i = 0; i < leitungen.Count; i++)
            {
              I[i] = leitungen[i].InI.NewValue;
              Ik1[i] = Ik0[i];

            }

            CalcU();
            CalcDeltaPowerloss();

            bool r = QuantityCheck();

            for (int i = 0; i < leitungen.Count; i++)
              leitungen[i].OutU.NewValue = Ik0[i];

            // The step ends only on convergence after a prior pass in this step; otherwise loop
            // stays 1 and the lines are asked for new currents.
            if (r && (iterationStep == false))
            {
              OutI0.NewValue = sumI;
              loop = 0;
              step = SimulationStatus.TimeStepCompleted;
            }
            else
            {
              iterationStep = false;
              loop = 1;
              step = SimulationStatus.IterationNeeded;
            }
          }

          break;
      }

      return step;
    }


    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
    protected override void Initialise()
    {
      base.Initialise();

      foreach (SubComponent system in SubComponents)
      {
        // The exact type match means subclasses of LeitungR are not collected.
        if (system.GetType() == typeof(LeitungR))
        {
          leitungen.Add((LeitungR)system);
        }
      }

      Ik0 = new double[leitungen.Count];
      Ik1 = new double[leitungen.Count];
      I = new double[leitungen.Count];

      iterationStep = true;
    }
  }  
}
