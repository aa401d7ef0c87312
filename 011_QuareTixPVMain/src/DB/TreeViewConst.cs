/*
 * Fixed Guids that mark the all-items and favorites tree nodes and drive favorites filtering.
 */
using System;

namespace QuareTix.PV.Main.DB
{
    public static class TreeViewConst
    {
        public static Guid AllItems = new Guid("B40E90A0-AAED-11de-8A39-0800200C9A66");
        public static Guid AllItemsInFavorites = new Guid("ADE4A300-C750-11DF-92E4-8B0E6188709B");
        public static Guid Favorites = new Guid("ADF13A30-C750-11DF-81FF-0B0E6188709B");
    }
}
