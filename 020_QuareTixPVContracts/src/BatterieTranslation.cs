/*
 * Supplies fixed lookup tables for choosing and labelling batteries. One method maps capacity
 * labels to a runtime number. The others map hard-coded Guids to display strings read from
 * Resource. Every method builds and returns a new dictionary on each call, so a caller can change
 * its copy without affecting later calls.
 */
using System;
using System.Collections.Generic;

namespace QuareTix.PV.Contracts
{
    public class BatterieTranslation
    {
        /// <summary>
        /// Defines the association between the capacity of a battery and the time an application runs with that battery
        /// </summary>
        public Dictionary<string, double> CapacityTimeDict()
        {
            // Keys must match exactly, including the comma decimal separator and the "AAA "
            // prefix. Most entries keep a ratio of 5 (200Ah gives 1000, 0,1Ah gives 0.5), while
            // "AAA 0,75Ah" uses its own value of 0.16.
            return new Dictionary<string, double> {
                {"200Ah", 1000},
                {"100Ah", 500},
                {"20Ah", 100},
                {"2Ah", 10},
                {"1Ah", 5},
                {"0,2Ah", 1},
                {"0,1Ah", 0.5},
                {"AAA 0,75Ah", 0.16}
            }; 
        }
        /// <summary>
        /// Keys are fixed Guids in braced string form and values are the Resource strings read at
        /// call time, so the keys stay the same while the text can differ.
        /// </summary>
        public Dictionary<Guid, string> GetLocalizedAvailableApplications()
        {
            return new Dictionary<Guid, string>
            { 
                {new Guid("{72272BF6-F386-4e51-AFA1-04ECF3C3D905}"), Resource.RS_Autobatterie},
                {new Guid("{2E8B7849-2E5C-450c-A06F-49D286B0C970}"+""), Resource.RS_Solarbatterie} ,
                {new Guid("{7E7CCB2B-79AC-40ac-B7B0-D0F8A72B293F}"+""), Resource.RS_Stationaer}
            };
        }

        public Dictionary<Guid, string> GetLocalizedAvailableAvailableConstructions()
        {
            return new Dictionary<Guid, string>
            { 
                {new Guid("{97CEE3BA-8CC9-40f8-90B7-15E9A30188E1}"), Resource.RS_Geschlossen} ,
                {new Guid("{843166C4-A60A-4978-BB91-64FF68112CC2}"), Resource.RS_Verschlossen__Gel} ,
                {new Guid("{A30B6BF5-EB62-11e2-A28F-0800200C9A66}"), Resource.RS_Verschlossen_AGM}              
            };
        }

        public Dictionary<Guid, string> GetLocalizedAvailableTypes()
        {
            return new Dictionary<Guid, string>
            { 
                {new Guid("{32BBBDEF-65DB-447a-A73E-9487EBE6A3D7}"), Resource.RS_Blei_Saeure} ,
                {new Guid("{E9AE228F-614A-4937-9D50-F16DA9A8FA67}"), Resource.RS_Ni_Cd} 
            };
        }

        /// <summary>
        /// Follows the same pattern as the other Guid-to-Resource tables, here for two plate
        /// constructions.
        /// </summary>
        public Dictionary<Guid, string> GetLocalizedFenceConstructions()
        {
            return new Dictionary<Guid, string>
            { 
                {new Guid("{C5303CCA-A05F-4896-A135-FDA8FD91D89C}"), Resource.RS_Gitterplatte} ,
                {new Guid("{3F38815C-D819-4e78-BF11-0FB58B02C5FD}"), Resource.RS_Panzerplatte}
            };
        }


    }
}
