// Part of the stand-ins in stubs/ for the IM client library and the IM server, which cannot be had
// here: the wire format the two share.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text.RegularExpressions;

namespace CSCLIENTLib
{
    /// <summary>
    /// The wire format that the client library stand-in and the IM server stand-in share: one line
    /// for each request, reply or push, its fields separated by tabs. A backslash escapes a tab, a
    /// line break and itself, so message text may hold them.
    /// </summary>
    internal static class Line
    {
        /// <summary>The server's port, unless its command line names another; Initialize uses it when given 0.</summary>
        public const int DefaultPort = 17465;

        public static string Join(IEnumerable<object> fields)
        {
            return string.Join("\t", fields.Select(field => Convert.ToString(field, CultureInfo.InvariantCulture)
                .Replace("\\", "\\\\").Replace("\t", "\\t").Replace("\n", "\\n").Replace("\r", "\\r")));
        }

        public static string[] Split(string line)
        {
            return line.Split('\t').Select(field => Regex.Replace(field, @"\\(.)", escape =>
                escape.Value == "\\t" ? "\t" : escape.Value == "\\n" ? "\n" : escape.Value == "\\r" ? "\r" : escape.Groups[1].Value)).ToArray();
        }
    }
}
