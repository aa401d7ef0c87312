/*
 * Holds a command string and its argument array as passed to the constructor, both read-only
 * afterwards.
 */
namespace QuareTix.MeteoSynModul
{
    public class Script
    {
        private readonly object[] _args;

        private readonly string _command;

        public Script(string command, object[] args)
        {
            this._command = command;
            // Only the array reference is stored, so callers can still change its elements.
            this._args = args;
        }

        public object[] Args
        {
            get
            {
                return this._args;
            }
        }

        public string Command
        {
            get
            {
                return this._command;
            }
        }
    }
}
