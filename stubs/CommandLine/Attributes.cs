// Replacement for the old command-line parser library: option attributes placed on the fields
// of an options object. Written from its callers.
using System;

namespace CommandLine
{
    /// <summary>
    /// Marks a field as a command-line option, e.g. -d / --database-file. A bool field is a
    /// switch; any other field takes a value. Either name may be null.
    /// </summary>
    [AttributeUsage(AttributeTargets.Field | AttributeTargets.Property, AllowMultiple = false)]
    public class OptionAttribute : Attribute
    {
        public OptionAttribute(string shortName, string longName)
        {
            ShortName = shortName;
            LongName = longName;
        }

        public string ShortName { get; private set; }
        public string LongName { get; private set; }
        public bool Required { get; set; }
        public string HelpText { get; set; }
    }

    /// <summary>
    /// Marks the method that returns the help screen; its names ask for that screen.
    /// </summary>
    [AttributeUsage(AttributeTargets.Method, AllowMultiple = false)]
    public class HelpOptionAttribute : Attribute
    {
        public HelpOptionAttribute(string shortName, string longName)
        {
            ShortName = shortName;
            LongName = longName;
        }

        public string ShortName { get; private set; }
        public string LongName { get; private set; }
        public string HelpText { get; set; }
    }
}
