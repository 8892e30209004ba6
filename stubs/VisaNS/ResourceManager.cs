// Stand-in for NI-VISA (NationalInstruments.VisaNS): no VISA library and no instrument bus exist here.
// The resources this stand-in knows are the ones it is told about, each mapped to a TCP host:port that
// answers for the instrument:
//   - the environment variable VISANS_RESOURCES: "GPIB0::7::INSTR=127.0.0.1:5025;USB0::...::INSTR=127.0.0.1:5026"
//   - the file VisaNS.resources.txt beside this assembly: one "name = host:port" a line, '#' starts a comment.
// None by default. FindResources throws ArgumentException when nothing matches, which Rendalor.Instrument takes as "nothing found".
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;

namespace NationalInstruments.VisaNS
{
    public class ResourceManager
    {
        public const string ResourcesVariable = "VISANS_RESOURCES";
        public const string ResourcesFileName = "VisaNS.resources.txt";

        private static readonly ResourceManager LocalManager = new ResourceManager();

        public static ResourceManager GetLocalManager()
        {
            return LocalManager;
        }

        /// <summary>
        /// Lists the known resource names matching a VISA search expression: '?' is any one character,
        /// '*' repeats the one before it, [..] is a set; the match ignores case.
        /// </summary>
        public string[] FindResources(string expression)
        {
            var pattern = new StringBuilder("^");
            foreach (char c in expression)
            {
                if (c == '?') pattern.Append('.');
                else if (c == '*' || c == '+' || c == '[' || c == ']') pattern.Append(c);
                else pattern.Append(Regex.Escape(c.ToString()));
            }
            pattern.Append('$');
            var regex = new Regex(pattern.ToString(), RegexOptions.IgnoreCase);
            string[] found = Resources().Keys.Where(name => regex.IsMatch(name)).ToArray();
            if (found.Length == 0)
                throw new ArgumentException("No resource matches '" + expression + "'.", nameof(expression));
            return found;
        }

        /// <summary>Resource name to "host:port", read afresh from the variable and the file.</summary>
        internal static Dictionary<string, string> Resources()
        {
            var map = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
            var entries = new List<string>();
            string file = Path.Combine(Path.GetDirectoryName(typeof(ResourceManager).Assembly.Location) ?? ".", ResourcesFileName);
            if (File.Exists(file))
                entries.AddRange(File.ReadAllLines(file).Select(line => line.Split('#')[0]));
            entries.AddRange((Environment.GetEnvironmentVariable(ResourcesVariable) ?? "").Split(';'));
            foreach (string entry in entries)
            {
                int eq = entry.IndexOf('=');
                if (eq > 0 && entry.Substring(eq + 1).Trim().Length > 0)
                    map[entry.Substring(0, eq).Trim()] = entry.Substring(eq + 1).Trim();
            }
            return map;
        }
    }
}
