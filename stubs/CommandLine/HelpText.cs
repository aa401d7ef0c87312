// Replacement for the old command-line parser library: the help screen builder. Written from
// its callers.
using System;
using System.Linq;
using System.Reflection;
using System.Text;

namespace CommandLine.Text
{
    /// <summary>Program name and version, the first line of the help screen.</summary>
    public class HeadingInfo
    {
        private readonly string _program;
        private readonly string _version;

        public HeadingInfo(string program, string version)
        {
            _program = program;
            _version = version;
        }

        public override string ToString()
        {
            return String.IsNullOrEmpty(_version) ? _program : _program + " " + _version;
        }
    }

    /// <summary>Copyright line of the help screen.</summary>
    public class CopyrightInfo
    {
        private readonly string _author;
        private readonly int _year;

        public CopyrightInfo(string author, int year)
        {
            _author = author;
            _year = year;
        }

        public override string ToString()
        {
            return String.Format("Copyright (C) {0} {1}", _year, _author);
        }
    }

    /// <summary>
    /// Help screen: heading, copyright, the lines added before the options, then one line per
    /// option of the options object with its help text.
    /// </summary>
    public class HelpText
    {
        private readonly HeadingInfo _heading;
        private readonly StringBuilder _preOptions = new StringBuilder();
        private readonly StringBuilder _options = new StringBuilder();

        public HelpText(HeadingInfo heading)
        {
            _heading = heading;
        }

        public CopyrightInfo Copyright { get; set; }

        public void AddPreOptionsLine(string value)
        {
            _preOptions.AppendLine(value);
        }

        public void AddOptions(object options)
        {
            var entries = options.GetType().GetFields(BindingFlags.Public | BindingFlags.Instance)
                .Select(f => (OptionAttribute)Attribute.GetCustomAttribute(f, typeof(OptionAttribute)))
                .Where(o => o != null)
                .Select(o => new { Name = CommandLineParser.OptionName(o), Text = (o.Required ? "Required. " : "") + (o.HelpText ?? "").Trim() })
                .ToList();
            var help = options.GetType().GetMethods(BindingFlags.Public | BindingFlags.Instance)
                .Select(m => (HelpOptionAttribute)Attribute.GetCustomAttribute(m, typeof(HelpOptionAttribute)))
                .FirstOrDefault(h => h != null);
            if (help != null)
                entries.Add(new { Name = "-" + help.ShortName + ", --" + help.LongName, Text = (help.HelpText ?? "").Trim() });

            int width = entries.Count == 0 ? 0 : entries.Max(e => e.Name.Length);
            foreach (var entry in entries)
                _options.AppendLine("  " + entry.Name.PadRight(width) + "    " + entry.Text);
        }

        public override string ToString()
        {
            var text = new StringBuilder();
            if (_heading != null)
                text.AppendLine(_heading.ToString());
            if (Copyright != null)
                text.AppendLine(Copyright.ToString());
            text.Append(_preOptions);
            text.Append(_options);
            return text.ToString();
        }

        public static implicit operator string(HelpText helpText)
        {
            return helpText.ToString();
        }
    }
}
