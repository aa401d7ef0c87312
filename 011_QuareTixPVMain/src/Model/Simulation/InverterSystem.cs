/*
 * Holds the wiring layout of a PV installation as a tree: an inverter system owns inverters, each
 * inverter owns MPP inputs, each MPP owns strings, and each string lists module indices. Each
 * factory method creates a child, appends it to its parent's list and returns it. Callers
 * therefore build the tree top down and fill in the returned object.
 */
using System;
using System.Collections.Generic;

namespace QuareTix.PV.Main.Model.Simulation
{
    public class ElectrString
    {
        /// <summary>
        /// Integer indices of the PV modules wired into this string; the list starts empty and
        /// keeps insertion order.
        /// </summary>
        public List<int> PVModuleIndices;

        public ElectrString()
        {
            PVModuleIndices = new List<int>();
        }
    }


    public class MPP
    {

        public List<ElectrString> Strings;

        public MPP()
        {
            Strings = new List<ElectrString>();
        }

        public ElectrString NewStr()
        {
            ElectrString str = new ElectrString();
            Strings.Add(str);
            return str;
        }
    }

    // Wechselrichter-Klasse
    public class Inverter
    {
        public List<MPP> MPPs;
        public Object ConnectedModelInv;

        public Inverter()
        {
            MPPs = new List<MPP>();
        }

        public MPP NewMPP()
        {
            MPP mpp = new MPP();
            MPPs.Add(mpp);
            return mpp;
        }

    }

    // Wechselrichteranlagen-Klasse
    public class InverterSystem
    {
        public List<Inverter> Inverters;
        public Object ConnectedModelInvSys;

        public InverterSystem()
        {
            Inverters = new List<Inverter>();
        }

        public Inverter NewInverter()
        {
            Inverter inv = new Inverter();
            Inverters.Add(inv);
            return inv;
        }

    }
}
