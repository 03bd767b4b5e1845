// Stand-in for the Melissa Data Phone Object COM server (PHONEOBJECTLib): the PhoneCheck object, made
// by StandIns.Create when CoCreateInstance is called for its class id. It works on the Phone and
// Zip records of the stand-in data file, MelissaData/MelissaData.xml.
using System.Linq;
using PHONEOBJECTLib;

namespace MelissaInterop
{
    /// <summary>
    /// Splits a number of digits into area code (when there are ten or more), prefix, suffix and
    /// extension. Lookup gives 1 when the area code and prefix are in service; CorrectAreaCode
    /// gives 1 with NewAreaCode when the prefix is in service in an area code of the ZIP.
    /// </summary>
    public class PhoneCheck : StandIn, PHONEOBJECTLib.PhoneCheck
    {
        public DataBaseErr_t Initialize(string DataPath) => (DataBaseErr_t)Load(DataPath);

        public int Lookup(string Phone, string Zip)
        {
            Split(Phone);
            return InService(AreaCode) ? 1 : 0;
        }

        public int CorrectAreaCode(string Phone, string Zip)
        {
            Split(Phone);
            NewAreaCode = Records("Zip").Where(z => z.A("Zip") == Zip).Select(z => z.A("AreaCode")).FirstOrDefault(InService) ?? "";
            return NewAreaCode != "" ? 1 : 0;
        }

        private bool InService(string Code) => Records("Phone").Any(p => p.A("AreaCode") == Code && p.A("Prefix") == Prefix);

        private void Split(string Phone)
        {
            var digits = new string((Phone ?? "").Where(char.IsDigit).ToArray()).PadRight(7);
            var start = digits.Length >= 10 ? 3 : 0;
            AreaCode = digits.Substring(0, start);
            Prefix = digits.Substring(start, 3).Trim();
            Suffix = digits.Substring(start + 3, 4).Trim();
            Extension = digits.Substring(start + 7).Trim();
            NewAreaCode = "";
        }

        public string AreaCode { get; private set; } = "";
        public string NewAreaCode { get; private set; } = "";
        public string Prefix { get; private set; } = "";
        public string Suffix { get; private set; } = "";
        public string Extension { get; private set; } = "";
    }
}
