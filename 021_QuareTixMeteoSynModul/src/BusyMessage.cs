/*
 * Declares a public class in the module namespace that has no members.
 */
using System.Windows.Forms;

namespace QuareTix.MeteoSynModul
{
    public class BusyMessage 
    {

    }
}
