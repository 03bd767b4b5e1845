// Stand-in for the Melissa Data COM servers' class factory: the native libole32.so (ole32.c) calls
// StandIns.Create with the class id that Mono passes to CoCreateInstance, and the returned IUnknown
// is the stand-in object (AddressObjects.cs, PhoneObject.cs) behind the interop types. Also the
// base the stand-ins share (their data file, MelissaData/MelissaData.xml) and the street line
// parser that Parse and AddressCheck use.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Xml.Linq;
using ADDRESSOBJECTLib;
using PHONEOBJECTLib;

namespace MelissaInterop
{
    public static class StandIns
    {
        /// <summary>
        /// The IUnknown of a new stand-in for the class id, or zero for a class it does not know.
        /// </summary>
        public static IntPtr Create(Guid ClassId)
        {
            object standIn = ClassId == typeof(AddressCheckCoClass).GUID ? new AddressCheck()
                : ClassId == typeof(ParseCoClass).GUID ? new Parse()
                : ClassId == typeof(StreetDataCoClass).GUID ? new StreetData()
                : ClassId == typeof(ZipCodeDataCoClass).GUID ? new ZipCodeData()
                : ClassId == typeof(PhoneCheckCoClass).GUID ? (object)new PhoneCheck() : null;
            return standIn == null ? IntPtr.Zero : Marshal.GetIUnknownForObject(standIn);
        }

        internal static string A(this XElement Record, string Name)
        {
            return Record?.Attribute(Name)?.Value ?? "";
        }
    }

    /// <summary>
    /// The data file and the current record of a search. The vendor's key check is not copied:
    /// SetLicenseString takes the key and looks at nothing.
    /// </summary>
    public abstract class StandIn
    {
        protected XElement _data;
        protected string _error = "";
        private List<XElement> _found = new List<XElement>();
        private int _at;

        /// <summary>
        /// Reads MelissaData.xml from the folder (a relative folder is taken from the program's
        /// folder); returns 0, or 1 with the error string set when the file is not there.
        /// </summary>
        protected int Load(string DataPath)
        {
            var file = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, DataPath ?? "", "MelissaData.xml");
            _error = File.Exists(file) ? "" : "Data file not found: " + file;
            _data = _error == "" ? XElement.Load(file) : null;
            return _data == null ? 1 : 0;
        }

        protected IEnumerable<XElement> Records(string Kind) => _data.Elements(Kind);

        /// <summary>Keeps the records found and makes the first current; 1 when there is one.</summary>
        protected int Find(IEnumerable<XElement> Found)
        {
            _found = Found.ToList();
            _at = 0;
            return _found.Count > 0 ? 1 : 0;
        }

        protected int Next() => ++_at < _found.Count ? 1 : 0;

        /// <summary>The current record's attribute named after the calling property.</summary>
        protected string Field([CallerMemberName] string Name = null) => _at < _found.Count ? _found[_at].A(Name) : "";

        protected DateTime Date(string Name) => DateTime.Parse(_data.A(Name), CultureInfo.InvariantCulture);

        public void SetLicenseString(string License) { }
        public string GetInitializeErrorString() => _error;
        public string GetBuildNumber() => _data.A("BuildNumber");
        public OleDate GetDatabaseDate() => Date("DatabaseDate");
    }

    /// <summary>
    /// A street line split into its parts: "210 East Capitol Avenue Apt 2" gives range 210, pre
    /// direction E, name CAPITOL, suffix AVE, suite APT 2. A Canadian line may start with
    /// suite-civic number, "1203-100 KING ST W".
    /// </summary>
    internal class Line
    {
        public string Range = "", PreDirection = "", StreetName = "", Suffix = "", PostDirection = "", SuiteName = "", SuiteNumber = "";

        static readonly Dictionary<string, string> Short = new Dictionary<string, string>
        {
            { "STREET", "ST" }, { "AVENUE", "AVE" }, { "ROAD", "RD" }, { "DRIVE", "DR" }, { "BOULEVARD", "BLVD" },
            { "LANE", "LN" }, { "COURT", "CT" }, { "PLACE", "PL" }, { "NORTH", "N" }, { "SOUTH", "S" },
            { "EAST", "E" }, { "WEST", "W" }, { "APARTMENT", "APT" }, { "SUITE", "STE" }
        };
        static readonly string[] Directions = { "N", "S", "E", "W", "NE", "NW", "SE", "SW" };
        static readonly string[] Suffixes = { "ST", "AVE", "RD", "DR", "BLVD", "LN", "CT", "PL", "WAY", "PKWY", "HWY", "CIR", "TER" };
        static readonly string[] Units = { "APT", "STE", "UNIT", "RM", "FL", "BLDG", "#" };

        public static Line Of(string Text, bool Canadian)
        {
            var line = new Line();
            var words = (Text ?? "").ToUpperInvariant().Replace("#", " # ").Split(new[] { ' ', ',', '.' }, StringSplitOptions.RemoveEmptyEntries)
                .Select(w => Short.TryGetValue(w, out var s) ? s : w).ToList();
            if (Canadian && words.Count > 0 && words[0].Contains("-"))
            {
                line.SuiteNumber = words[0].Split('-')[0];
                words[0] = words[0].Split('-')[1];
            }
            var unit = words.FindIndex(Units.Contains);
            if (unit > 0)
            {
                line.SuiteName = words[unit];
                line.SuiteNumber = string.Join(" ", words.Skip(unit + 1));
                words.RemoveRange(unit, words.Count - unit);
            }
            if (words.Count > 0 && char.IsDigit(words[0][0]))
            {
                line.Range = words[0];
                words.RemoveAt(0);
            }
            if (words.Count > 1 && Directions.Contains(words[0]))
            {
                line.PreDirection = words[0];
                words.RemoveAt(0);
            }
            if (words.Count > 1 && Directions.Contains(words.Last()))
            {
                line.PostDirection = words.Last();
                words.RemoveAt(words.Count - 1);
            }
            if (words.Count > 1 && Suffixes.Contains(words.Last()))
            {
                line.Suffix = words.Last();
                words.RemoveAt(words.Count - 1);
            }
            line.StreetName = string.Join(" ", words);
            return line;
        }

        /// <summary>The line without its suite.</summary>
        public string Street => string.Join(" ", new[] { Range, PreDirection, StreetName, Suffix, PostDirection }.Where(p => p != ""));
    }
}
