// Replacement for the old command-line parser library: fills the fields of an options object
// from the arguments. Written from its callers.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;

namespace CommandLine
{
    /// <summary>
    /// Parses "-x value", "-xvalue", "--long value" and "--long=value"; bool fields are switches.
    /// On an error, or when help is asked for, it writes the messages and the help screen to the
    /// help writer and returns false.
    /// </summary>
    public class CommandLineParser
    {
        public bool ParseArguments(string[] args, object options, TextWriter helpWriter)
        {
            var fields = options.GetType().GetFields(BindingFlags.Public | BindingFlags.Instance)
                .Select(f => new { Field = f, Option = (OptionAttribute)Attribute.GetCustomAttribute(f, typeof(OptionAttribute)) })
                .Where(x => x.Option != null).ToList();
            var helpMethod = options.GetType().GetMethods(BindingFlags.Public | BindingFlags.Instance)
                .FirstOrDefault(m => Attribute.IsDefined(m, typeof(HelpOptionAttribute)));
            var help = helpMethod == null ? null : (HelpOptionAttribute)Attribute.GetCustomAttribute(helpMethod, typeof(HelpOptionAttribute));

            var errors = new List<string>();
            var seen = new HashSet<FieldInfo>();
            for (int i = 0; i < args.Length; i++)
            {
                string arg = args[i];
                string name, value = null;
                bool isLong;
                if (arg.StartsWith("--") && arg.Length > 2)
                {
                    isLong = true;
                    name = arg.Substring(2);
                    int eq = name.IndexOf('=');
                    if (eq >= 0)
                    {
                        value = name.Substring(eq + 1);
                        name = name.Substring(0, eq);
                    }
                }
                else if (arg.StartsWith("-") && arg.Length > 1)
                {
                    isLong = false;
                    name = arg.Substring(1, 1);
                    if (arg.Length > 2)
                        value = arg.Substring(2);
                }
                else
                {
                    errors.Add(String.Format("Unexpected argument: {0}", arg));
                    continue;
                }

                if (help != null && name == (isLong ? help.LongName : help.ShortName))
                {
                    WriteHelp(options, helpMethod, helpWriter, null);
                    return false;
                }

                var match = fields.FirstOrDefault(x => name == (isLong ? x.Option.LongName : x.Option.ShortName));
                if (match == null)
                {
                    errors.Add(String.Format("Unknown option: {0}", arg));
                    continue;
                }

                seen.Add(match.Field);
                if (match.Field.FieldType == typeof(bool))
                {
                    if (value != null)
                        errors.Add(String.Format("Option {0} takes no value", arg));
                    else
                        match.Field.SetValue(options, true);
                    continue;
                }

                if (value == null)
                {
                    if (i + 1 >= args.Length)
                    {
                        errors.Add(String.Format("Option {0} needs a value", arg));
                        continue;
                    }
                    value = args[++i];
                }

                try
                {
                    match.Field.SetValue(options, Convert.ChangeType(value, match.Field.FieldType, System.Globalization.CultureInfo.InvariantCulture));
                }
                catch (Exception)
                {
                    errors.Add(String.Format("Invalid value for {0}: {1}", arg, value));
                }
            }

            foreach (var x in fields.Where(x => x.Option.Required && !seen.Contains(x.Field)))
                errors.Add(String.Format("Required option missing: {0}", OptionName(x.Option)));

            if (errors.Count == 0)
                return true;

            WriteHelp(options, helpMethod, helpWriter, errors);
            return false;
        }

        internal static string OptionName(OptionAttribute option)
        {
            if (option.ShortName != null && option.LongName != null)
                return "-" + option.ShortName + ", --" + option.LongName;
            return option.ShortName != null ? "-" + option.ShortName : "--" + option.LongName;
        }

        private static void WriteHelp(object options, MethodInfo helpMethod, TextWriter writer, IList<string> errors)
        {
            if (writer == null)
                return;
            if (errors != null)
                foreach (string error in errors)
                    writer.WriteLine("ERROR: " + error);
            if (helpMethod != null)
                writer.WriteLine(helpMethod.Invoke(options, null));
        }
    }
}
