/*
 * Collects energy-balance results from three kinds of sub-zones (meteo, PV field, inverter) and
 * publishes totals as its own state variables each simulation step. Initialise sorts the
 * sub-components into three lists by exact type and links each inverter zone to its PV zones
 * through an ID prefix. SimulateTimeStep waits until every port of the component and of all zones
 * has a new value. It then runs a fixed pipeline: reset accumulators, balance meteo zones, feed
 * their output radiation to the PV fields that reference them, pass inverter counts down, balance
 * PV fields, sum their produced energy into inverter zones, balance inverter zones, and aggregate.
 * Meteo results are area-weighted means, PV and inverter results plain sums; the area weights are
 * computed once, on the first complete step.
 */
using System;
using System.Collections.Generic;
using QuareTix.Simulation;
using St=QuareTix.SimulationLibrary.GenericTypes<double>.Signal;

namespace QuareTix.SimulationGeneral
{
	/// <summary>
	/// Each zone's Bilanzieren does the per-zone work; this class only orders those calls, moves
	/// values between the zones and sums their results.
	/// </summary>
	public class EnergieBilanz:Component
	{

		/// <summary>
		/// Filled in Initialise with sub-components whose runtime type is exactly BilanzzoneMeteo;
		/// derived types are not picked up because the check compares GetType() for equality.
		/// </summary>
		private List<BilanzzoneMeteo> bilanzzonenMeteo;
		/// <summary>
		/// PV field zones in sub-component order; inverter zones store positions into this list, so
		/// its order must stay as Initialise left it.
		/// </summary>
		private List<BilanzzonePVFeld> bilanzzonenPVFeld;
		/// <summary>
		/// Inverter zones; each holds in IndicesOfBilanzZonePV the positions of its PV zones in
		/// bilanzzonenPVFeld.
		/// </summary>
		private List<BilanzzoneWR> bilanzzonenWR;
		
		
		/// <summary>
		/// Sum of the areas of all PV fields linked to meteo zones. The value -1 marks it as not
		/// yet computed. SimulateTimeStep fills it on its first complete step and never again, so
		/// later changes to TotalArea are not picked up.
		/// </summary>
		private double totalVarea;
		
		
		//Zeiten um die Simulation zu beobachten
		private long[] SimulationsZeit;
		
		//Meteodaten in
		public StateVariable<double> MeteoStrahlungIn;
		public StateVariable<double> MeteoSpektrumsAbweichung;
		public StateVariable<double> MeteoAufstaenderung;
		public StateVariable<double> MeteoVerschattung;
		public StateVariable<double> MeteoReflexion;

		//Meteodaten out
		public StateVariable<double> MeteoStrahlungOut;
		
		//Energiebilanzmessungen PV Module
		public StateVariable<double> PVGlobalstrahlung;
		public StateVariable<double> PVVerschmutzung;
		public StateVariable<double> PVSTCKonversion;
		public StateVariable<double> PVNennEnergie;
		public StateVariable<double> PVModulverschattungsVerlust;
		public StateVariable<double> PVTeillastVerlust;
		public StateVariable<double> PVTemperaturVerlust;
		public StateVariable<double> PVDiodenVerlust;
		public StateVariable<double> PVMismatchUserVerlust;
		public StateVariable<double> PVMismatchVerschaltungVerlust;
		public StateVariable<double> PVStringVerkabelungVerlust;
		public StateVariable<double> PVVerlustDCVerkabelung;
		public StateVariable<double> PVMoeglicheEnergie;
		public StateVariable<double> PVAbregelungTrackingbereichVerlust;
		public StateVariable<double> PVAbregelungDCStromVerlust;
		public StateVariable<double> PVAbregelungDCLeistungVerlust;
		public StateVariable<double> PVAbregelungACLeistungVerlust;
		public StateVariable<double> PVVerlustMPPAnpassung;
		public StateVariable<double> PVErzeugteEnergie;
		
		//Energiebilanzmessungen WR
		public StateVariable<double> WREingangsEnergie;
		public StateVariable<double> WRVerlustAbweichungUVonUnenn;
		public StateVariable<double> WRVerlustDCACWandlung;
		public StateVariable<double> WRVerlustEigenverbrauch;
		public StateVariable<double> WRVerlustZusätzlicheAbregelung;
		public StateVariable<double> WRVerlustACVerkabelung;		
		public StateVariable<double> WREingespeisteEnergie;
		
		
		
		
		/// <summary>
		/// Starts with empty zone lists, which Initialise fills, and creates every output state
		/// variable, each bound to its signal id from St.
		/// </summary>
		public EnergieBilanz(string name, SimulationInfo info):base(name,info)
		{
			
			bilanzzonenMeteo=new List<BilanzzoneMeteo>();
			bilanzzonenPVFeld=new List<BilanzzonePVFeld>();
			bilanzzonenWR=new List<BilanzzoneWR>();
			totalVarea=-1;
			
			
			// Holds one accumulated tick count per pipeline phase of SimulateTimeStep: 0 the port
			// check when it fails, 1 reset, 2 meteo balance, 3 radiation distribution and area
			// weights, 4 inverter counts, 5 PV balance, 6 PV energy collection, 7 inverter balance
			// plus aggregation.
			SimulationsZeit=new long[8];
			for(int i=0;i<SimulationsZeit.Length;i++)
				SimulationsZeit[i]=0;
			
			
			// The meteo outputs use the radiation context; all PV and inverter outputs below use
			// the energy context.
			MeteoStrahlungIn=new StateVariable<double>(this,St.MeteoStrahlungIn,info,RadiationContext.Instance);
			MeteoSpektrumsAbweichung=new StateVariable<double>(this,St.MeteoSpektrumsAbweichung,info,RadiationContext.Instance);
			MeteoAufstaenderung=new StateVariable<double>(this,St.MeteoAufstaenderung,info,RadiationContext.Instance);
			MeteoVerschattung=new StateVariable<double>(this,St.MeteoVerschattung,info,RadiationContext.Instance);
			MeteoReflexion=new StateVariable<double>(this,St.MeteoReflexion,info,RadiationContext.Instance);
			MeteoStrahlungOut=new StateVariable<double>(this,St.MeteoStrahlungOut,info,RadiationContext.Instance);
		
			
			PVGlobalstrahlung=new StateVariable<double>(this, St.PVGlobalstrahlung, info,EnergyContext.Instance);
			PVVerschmutzung=new StateVariable<double>(this, St.PVVerschmutzung, info,EnergyContext.Instance);
			PVSTCKonversion=new StateVariable<double>(this, St.PVSTCKonversion, info,EnergyContext.Instance);
			PVNennEnergie=new StateVariable<double>(this, St.PVNennEnergie, info,EnergyContext.Instance);
			PVModulverschattungsVerlust=new StateVariable<double>(this, St.PVModulverschattungsVerlust, info,EnergyContext.Instance);
			PVTeillastVerlust=new StateVariable<double>(this, St.PVTeillastVerlust, info,EnergyContext.Instance);
			PVTemperaturVerlust=new StateVariable<double>(this, St.PVTemperaturVerlust, info,EnergyContext.Instance);
			PVDiodenVerlust=new StateVariable<double>(this, St.PVDiodenVerlust, info,EnergyContext.Instance);
			PVMismatchUserVerlust=new StateVariable<double>(this, St.PVMismatchUserVerlust, info,EnergyContext.Instance);
			PVMismatchVerschaltungVerlust=new StateVariable<double>(this, St.PVMismatchVerschaltungVerlust, info,EnergyContext.Instance);
			PVStringVerkabelungVerlust=new StateVariable<double>(this, St.PVStringVerkabelungVerlust, info,EnergyContext.Instance);
			PVVerlustDCVerkabelung=new StateVariable<double>(this, St.PVVerlustDCVerkabelung, info,EnergyContext.Instance);
			PVMoeglicheEnergie=new StateVariable<double>(this, St.PVMoeglicheEnergie, info,EnergyContext.Instance);
			PVAbregelungTrackingbereichVerlust=new StateVariable<double>(this, St.PVAbregelungTrackingbereichVerlust, info,EnergyContext.Instance);
			PVAbregelungDCStromVerlust=new StateVariable<double>(this, St.PVAbregelungDCStromVerlust, info,EnergyContext.Instance);
			PVAbregelungDCLeistungVerlust=new StateVariable<double>(this, St.PVAbregelungDCLeistungVerlust, info,EnergyContext.Instance);
			PVAbregelungACLeistungVerlust=new StateVariable<double>(this, St.PVAbregelungACLeistungVerlust, info,EnergyContext.Instance);
			PVVerlustMPPAnpassung=new StateVariable<double>(this, St.PVVerlustMPPAnpassung, info,EnergyContext.Instance);
			PVErzeugteEnergie=new StateVariable<double>(this, St.PVErzeugteEnergie, info,EnergyContext.Instance);
			
			
			WREingangsEnergie=new StateVariable<double>(this,St.WREingangsEnergie,info,EnergyContext.Instance);
			WRVerlustAbweichungUVonUnenn=new StateVariable<double>(this,St.WRVerlustAbweichungUVonUnenn,info,EnergyContext.Instance);
			WRVerlustDCACWandlung=new StateVariable<double>(this,St.WRVerlustDCACWandlung,info,EnergyContext.Instance);
			WRVerlustEigenverbrauch=new StateVariable<double>(this,St.WRVerlustEigenverbrauch,info,EnergyContext.Instance);
			WRVerlustZusätzlicheAbregelung=new  StateVariable<double>(this,St.WRVerlustZusätzlicheAbregelung,info,EnergyContext.Instance);
			WRVerlustACVerkabelung=new  StateVariable<double>(this,St.WRVerlustACVerkabelung,info,EnergyContext.Instance);
			WREingespeisteEnergie=new StateVariable<double>(this,St.WREingespeisteEnergie,info,EnergyContext.Instance);
			
			
		}
		
		
		/// <summary>
		/// Returns true only when every port of this component and of every zone in the three lists
		/// reports a new value; the first port without one ends the check with false. With no
		/// zones, only the component's own ports count.
		/// </summary>
		private bool AllPortsWithValues(){
			foreach (Port c in PortsOfComponent) {
				if(!c.NewValueAvailable) return false;
			}
			foreach(BilanzzoneMeteo b in bilanzzonenMeteo){
				 foreach(Port c in b.Ports){
			 		 if(!c.NewValueAvailable) return false;	
				 }
			}
			foreach(BilanzzonePVFeld b in bilanzzonenPVFeld){
				foreach(Port c in b.Ports){
					if(!c.NewValueAvailable) return false;
				}
			}
			foreach(BilanzzoneWR b in bilanzzonenWR){
				foreach(Port c in b.Ports){
			 		if(!c.NewValueAvailable) return false;	
				}
			}
			return true;
		}
 
		/// <summary>
		/// Runs once per step. When inputs are incomplete it returns Valid without touching any
		/// output; otherwise it runs the whole pipeline and returns Complete. The step-size
		/// references are left unchanged.
		/// </summary>
		protected override SimulationStatus SimulateTimeStep(ref double ?requestedStepSize, ref double ?requestedNextStepSize)
		{
			SimulationStatus status=SimulationStatus.Valid;

			
			// Environment.TickCount counts milliseconds; the difference taken after each phase is
			// added to that phase's slot in SimulationsZeit.
			long tmpTickCountValue=Environment.TickCount;
					
			if(!AllPortsWithValues())
			{
				SimulationsZeit[0]+=Environment.TickCount-tmpTickCountValue;
				
				return status;
			}
				
			//Alle Bilnaz-Zweige loeschen für den nächsten Simulationsschritt

			tmpTickCountValue=Environment.TickCount;
			
			// The PV and inverter accumulators are added to with += further down, so they must be
			// zeroed here each step or the previous step's values would carry over.
			foreach(BilanzzonePVFeld b in bilanzzonenPVFeld){
		 		b.GesamtStrahlung=0;
		 		b.MeteoAnFeldCounter=0;
			}
			foreach(BilanzzoneWR b in bilanzzonenWR){
				b.GesamtPVEnergie=0;
			}
			SimulationsZeit[1]+=Environment.TickCount-tmpTickCountValue;
			tmpTickCountValue=Environment.TickCount;
			
			//Werte in die Meteobilanzzonen schreiben
			foreach(BilanzzoneMeteo b in bilanzzonenMeteo){
				// Meteo zones are balanced first because their MeteoStrahlungOut feeds the PV
				// fields in the next phase.
				b.Bilanzieren(info.StepSize);	
			}
			SimulationsZeit[2]+=Environment.TickCount-tmpTickCountValue;
			tmpTickCountValue=Environment.TickCount;
			
			//Meteostrahlung auf PV-Felder verteilen
			
			foreach(BilanzzoneMeteo b in bilanzzonenMeteo){
				foreach(BilanzzonePVFeld c in bilanzzonenPVFeld){
					// A PV field may name several meteo zones; each matching ID adds that zone's
					// output radiation and raises the counter by one. A meteo ID listed twice in
					// one field is counted twice. A field naming no existing zone keeps
					// GesamtStrahlung 0 and counter 0.
					foreach(string s in c.MeteoID.Value){
						if(s.Equals(b.ID.Value)){
							c.GesamtStrahlung+=b.MeteoStrahlungOut.Value;
							c.MeteoAnFeldCounter++;
						}
					}
				}
			}
			// Done only once. Each meteo zone's Area gets the TotalArea of every PV field
			// referencing it, and the same areas are summed in totalVarea. Example: zone A linked
			// by fields of 30 and 20, zone B by one of 50, gives totalVarea 100 and ratios 0.5 and
			// 0.5.
			if(totalVarea<0){
				totalVarea=0;
				foreach(BilanzzoneMeteo b in bilanzzonenMeteo){
					foreach(BilanzzonePVFeld c in bilanzzonenPVFeld){
						foreach(string s in c.MeteoID.Value){
							if(s.Equals(b.ID.Value)){
								totalVarea+=c.TotalArea.NewValue;	
								b.Area+=c.TotalArea.NewValue;
							}							
						}
					}
				}
				// With totalVarea 0, as when no field references any meteo zone, the division is
				// 0/0 and gives NaN in double arithmetic.
				foreach(BilanzzoneMeteo b in bilanzzonenMeteo)
					b.AreaRatio=b.Area/totalVarea;
			}
			SimulationsZeit[3]+=Environment.TickCount-tmpTickCountValue;
			tmpTickCountValue=Environment.TickCount;

			//AnzahWR zuweisen
			foreach(BilanzzoneWR b in bilanzzonenWR){
				for(int i=0;i<b.IndicesOfBilanzZonePV.Count;i++){
					// Each PV field takes the inverter count of its inverter zone before its own
					// balance runs; if a field sits in two inverter zones, the one later in the
					// list wins.
					bilanzzonenPVFeld[b.IndicesOfBilanzZonePV[i]].AnzahlWR=b.AnzahlWR.NewValue;
				}
			}
			
			SimulationsZeit[4]+=Environment.TickCount-tmpTickCountValue;
			tmpTickCountValue=Environment.TickCount;			
			

			//Bilanzierung der PV-Felder
			foreach(BilanzzonePVFeld b in bilanzzonenPVFeld){
				// Runs after radiation and AnzahlWR are set, so each field balances with the
				// current step's inputs.
				b.Bilanzieren();
			}
			
			SimulationsZeit[5]+=Environment.TickCount-tmpTickCountValue;
			tmpTickCountValue=Environment.TickCount;							

			//Sammel PV Energie
			foreach(BilanzzoneWR b in bilanzzonenWR){
				for(int i=0;i<b.IndicesOfBilanzZonePV.Count;i++){
					// Reads the PVErzeugteEnergie that the PV balance above has just produced for
					// each linked field into the inverter zone's total.
					b.GesamtPVEnergie+=bilanzzonenPVFeld[b.IndicesOfBilanzZonePV[i]].PVErzeugteEnergie.Value;	
				}
			}
			
			SimulationsZeit[6]+=Environment.TickCount-tmpTickCountValue;
			tmpTickCountValue=Environment.TickCount;			
			

			foreach(BilanzzoneWR b in bilanzzonenWR){
				// Inverter zones balance last, using the GesamtPVEnergie just collected.
				b.Bilanzieren();
			}
			
			
			//Energiebilanz Meteocontext auf die Bilanzebene schreiben (Messgrößen)
			double meteoStrahlungIn=0;
			double meteoSpektrumsabweichung=0;
			double meteoAufstaenderung=0;
			double meteoVerschattung=0;
			double meteoReflexion=0;
			double meteoStrahlungOut=0;
			foreach(BilanzzoneMeteo b in bilanzzonenMeteo){
				// Area-weighted mean over meteo zones: with ratios 0.5 and 0.5 and
				// MeteoStrahlungIn 800 and 600, the published value is 0.5*800+0.5*600 = 700. A
				// meteo zone linked to no PV field has ratio 0 and adds nothing.
				meteoStrahlungIn+=b.MeteoStrahlungIn.Value*b.AreaRatio;
				meteoSpektrumsabweichung+=b.MeteoSpektrumsAbweichung.Value*b.AreaRatio;
				meteoAufstaenderung+=b.MeteoAufstaenderung.Value*b.AreaRatio;
				meteoVerschattung+=b.MeteoVerschattung.Value*b.AreaRatio;
				meteoReflexion+=b.MeteoReflexion.Value*b.AreaRatio;
				meteoStrahlungOut+=b.MeteoStrahlungOut.Value*b.AreaRatio;
			}
			MeteoStrahlungIn.Value=meteoStrahlungIn;
			MeteoSpektrumsAbweichung.Value=meteoSpektrumsabweichung;
			MeteoAufstaenderung.Value=meteoAufstaenderung;
			MeteoVerschattung.Value=meteoVerschattung;
			MeteoReflexion.Value=meteoReflexion;
			MeteoStrahlungOut.Value=meteoStrahlungOut;
			
			//Energiebilanz PVcontext auf die Bilanzebene schreiben (Messgrößen)
			double pVGlobalstrahlung=0;
			double pVVerschmutzung=0;
			double pVSTCKonversion=0;
			double pVNennEnergie=0;
			double pVModulverschattungsVerlust=0;
			double pVTeillastVerlust=0;
			double pVTemperaturVerlust=0;
			double pVDiodenVerlust=0;
			double pVMismatchUserVerlust=0;
			double pVMismatchVerschaltungVerlust=0;
			double pVStringVerkabelungVerlust=0;
			double pVVerlustDCVerkabelung=0;
			double pVMoeglicheEnergie=0;
			double pVAbregelungTrackingbereichVerlust=0;
			double pVAbregelungDCStromVerlust=0;
			double pVAbregelungDCLeistungVerlust=0;
			double pVAbregelungACLeistungVerlust=0;
			double pVVerlustMPPAnpassung=0;
			double pVErzeugteEnergie=0;
			
			// PV results are plain sums over all fields with no weighting; with no PV fields every
			// PV output is 0.
			foreach(BilanzzonePVFeld b in bilanzzonenPVFeld){
				pVGlobalstrahlung+=b.PVGlobalstrahlung.Value;
				pVVerschmutzung+=b.PVVerschmutzung.Value;
				pVSTCKonversion+=b.PVSTCKonversion.Value;
				pVNennEnergie+=b.PVNennEnergie.Value;
				pVModulverschattungsVerlust+=b.PVModulverschattungsVerlust.Value;
				pVTeillastVerlust+=b.PVTeillastVerlust.Value;
				pVTemperaturVerlust+=b.PVTemperaturVerlust.Value;
				pVDiodenVerlust+=b.PVDiodenVerlust.Value;
				pVMismatchUserVerlust+=b.PVMismatchUserVerlust.Value;
				pVMismatchVerschaltungVerlust+=b.PVMismatchVerschaltungVerlust.Value;
				pVStringVerkabelungVerlust+=b.PVStringVerkabelungVerlust.Value;
				pVVerlustDCVerkabelung+=b.PVVerlustDCVerkabelung.Value;
				pVMoeglicheEnergie+=b.PVMoeglicheEnergie.Value;
				pVAbregelungTrackingbereichVerlust+=b.PVAbregelungTrackingbereichVerlust.Value;
				pVAbregelungDCStromVerlust+=b.PVAbregelungDCStromVerlust.Value;
				pVAbregelungDCLeistungVerlust+=b.PVAbregelungDCLeistungVerlust.Value;
				pVAbregelungACLeistungVerlust+=b.PVAbregelungACLeistungVerlust.Value;
				pVVerlustMPPAnpassung+=b.PVVerlustMPPAnpassung.Value;
				pVErzeugteEnergie+=b.PVErzeugteEnergie.Value;
			}
			PVGlobalstrahlung.Value=pVGlobalstrahlung;
			PVVerschmutzung.Value=pVVerschmutzung;
			PVSTCKonversion.Value=pVSTCKonversion;
			PVNennEnergie.Value=pVNennEnergie;
			PVModulverschattungsVerlust.Value=pVModulverschattungsVerlust;
			PVTeillastVerlust.Value=pVTeillastVerlust;
			PVTemperaturVerlust.Value=pVTemperaturVerlust;
			PVDiodenVerlust.Value=pVDiodenVerlust;
			PVMismatchUserVerlust.Value=pVMismatchUserVerlust;
			PVMismatchVerschaltungVerlust.Value=pVMismatchVerschaltungVerlust;
			PVStringVerkabelungVerlust.Value=pVStringVerkabelungVerlust;
			PVVerlustDCVerkabelung.Value=pVVerlustDCVerkabelung;
			PVMoeglicheEnergie.Value=pVMoeglicheEnergie;
			PVAbregelungTrackingbereichVerlust.Value=pVAbregelungTrackingbereichVerlust;
			PVAbregelungDCStromVerlust.Value=pVAbregelungDCStromVerlust;
			PVAbregelungDCLeistungVerlust.Value=pVAbregelungDCLeistungVerlust;
			PVAbregelungACLeistungVerlust.Value=pVAbregelungACLeistungVerlust;
			PVVerlustMPPAnpassung.Value=pVVerlustMPPAnpassung;
			PVErzeugteEnergie.Value=pVErzeugteEnergie;
			
			//Energiebilanz WRcontext auf die Bilanzebene schreiben (Messgrößen)
			double wREingangsEnergie=0;
			double wRVerlustAbweichungUVonUnenn=0;
			double wRVerlustDCACWandlung=0;
			double wRVerlustEigenverbrauch=0;
			double wRVerlustZusätzlicheAbregelung=0;
			double wRVerlustACVerkabelung=0;		
			double wREingespeisteEnergie=0;
			
			// Inverter results are likewise summed over zones; with no inverter zones every
			// inverter output is 0.
			foreach(BilanzzoneWR b in bilanzzonenWR){
				wREingangsEnergie+=b.WREingangsEnergie.Value;
				wRVerlustAbweichungUVonUnenn+=b.WRVerlustAbweichungUVonUnenn.Value;
				wRVerlustDCACWandlung+=b.WRVerlustDCACWandlung.Value;
				wRVerlustEigenverbrauch+=b.WRVerlustEigenverbrauch.Value;
				wRVerlustZusätzlicheAbregelung+=b.WRVerlustZusätzlicheAbregelung.Value;
				wRVerlustACVerkabelung+=b.WRVerlustACVerkabelung.Value;
				wREingespeisteEnergie+=b.WREingespeisteEnergie.Value;
			}
			WREingangsEnergie.Value=wREingangsEnergie;
			WRVerlustAbweichungUVonUnenn.Value=wRVerlustAbweichungUVonUnenn;
			WRVerlustDCACWandlung.Value=wRVerlustDCACWandlung;
			WRVerlustEigenverbrauch.Value=wRVerlustEigenverbrauch;
			WRVerlustZusätzlicheAbregelung.Value=wRVerlustZusätzlicheAbregelung;
			WRVerlustACVerkabelung.Value=wRVerlustACVerkabelung;		
			WREingespeisteEnergie.Value=wREingespeisteEnergie;
			
			SimulationsZeit[7]+=Environment.TickCount-tmpTickCountValue;
			tmpTickCountValue=Environment.TickCount;
			
			// Complete is returned only on this path, after all outputs for the step have been
			// written.
			return SimulationStatus.Complete;
		}
		
		/// <summary>
		/// Calls the base first, then sorts SubComponents by exact runtime type; a sub-component of
		/// any other type is ignored. Afterwards it builds the PV index list of each inverter zone.
		/// </summary>
		protected override void Initialise()
		{
			base.Initialise();
				
			foreach(SubComponent b in SubComponents)
			{
				if(b.GetType()==typeof(BilanzzoneMeteo)){
					bilanzzonenMeteo.Add((BilanzzoneMeteo)b);
				}
				if(b.GetType()==typeof(BilanzzonePVFeld)){
					bilanzzonenPVFeld.Add((BilanzzonePVFeld)b);
				}
				if(b.GetType()==typeof(BilanzzoneWR)){
					bilanzzonenWR.Add((BilanzzoneWR)b);
				}
			}
		
			foreach(BilanzzoneWR b in bilanzzonenWR)
			{
				// Every inverter zone scans all PV zones, so a PV zone is linked to each inverter
				// zone whose ID equals its prefix.
				for(int i=0;i<bilanzzonenPVFeld.Count;i++){
					BilanzzonePVFeld f=bilanzzonenPVFeld[i];
					// A PV zone belongs to an inverter zone when the text before the second
					// underscore in its ID equals the inverter zone's ID. Example: "WR1_A_3" gives
					// prefix "WR1". An ID with fewer than two underscores yields -1 here and
					// belongs to no inverter zone.
					int indexOfUl=IndexFromOccurrenceOf(f.ID.Value,"_");
					if(indexOfUl<0) continue;
					// Keeps everything before the second underscore, so "WR1_A_3" yields "WR1_A",
					// which must equal the inverter zone's ID exactly, since string.Equals
					// compares ordinally.
					string n=f.ID.Value.Substring(0,indexOfUl);
					if(n.Equals(b.ID.Value)){
						b.IndicesOfBilanzZonePV.Add(i);
					}
				}
			}
			
			
		}
		
		/// <summary>
		/// Returns the index of the second occurrence of search in text, or -1 when there are fewer
		/// than two. Example: "WR1_A_3" with "_" finds 3 first, then searches from 4 and returns 5.
		/// Because the second search starts one character after the first hit, overlapping matches
		/// count for a longer search string.
		/// </summary>
		private int IndexFromOccurrenceOf(string text, string search) {
			int firstOccurrence =  text.IndexOf(search, StringComparison.InvariantCulture);    
	    if(firstOccurrence == -1)    
	        return -1;    
		
	  	return text.IndexOf(search, firstOccurrence + 1, StringComparison.InvariantCulture);    
		}    
		
	}
}
