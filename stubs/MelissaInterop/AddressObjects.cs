// Stand-in for the Melissa Data Address Object COM server (ADDRESSOBJECTLib): the objects AddressCheck,
// Parse, StreetData and ZipCodeData, made by StandIns.Create when CoCreateInstance is called for
// their class ids. They work on the stand-in data file, MelissaData/MelissaData.xml.
using System;
using System.Linq;
using System.Xml.Linq;
using ADDRESSOBJECTLib;

namespace MelissaInterop
{
    /// <summary>
    /// Verifies an address against the street ranges of its ZIP (or of its city and state when the
    /// ZIP is empty), then against the delivery points: DPV footnotes AA with BB (confirmed), N1
    /// (suite missing), CC (suite not known) or M3 (no such delivery point); A1 when no range holds
    /// the address.
    /// </summary>
    public class AddressCheck : StandIn, IAddressCheck
    {
        private string _path = "";
        private Line _line = new Line();
        private XElement _street, _point;

        public void SetPathToUSFiles(string Path) => _path = Path;
        public void SetPathToRBDIFiles(string Path) { }
        public void SetPathToDPVFiles(string Path) { }
        public AddressObjectErrorCodes InitializeDataFiles() => (AddressObjectErrorCodes)Load(_path);
        public OleDate GetLicenseExpirationDate() => Date("LicenseExpirationDate");
        public OleDate GetUSExpirationDate() => Date("USExpirationDate");

        public void ClearProperties()
        {
            Address = City = State = Zip = CountryCode = Suite = StatusCode = ErrorCode = ErrorString = DPVFootnotes = "";
            _line = new Line();
            _street = _point = null;
        }

        public int VerifyAddress()
        {
            _line = Line.Of(Address, false);
            var zip = (Zip ?? "").Length > 5 ? Zip.Substring(0, 5) : Zip ?? "";
            _street = Records("Street").FirstOrDefault(s => (s.A("Zip") == zip || zip == "" && Records("Zip").Any(z => z.A("Zip") == s.A("Zip")
                    && z.A("City") == City?.ToUpperInvariant() && z.A("State") == State?.ToUpperInvariant()))
                && s.A("StreetName") == _line.StreetName && (_line.Suffix == "" || _line.Suffix == s.A("Suffix")) && InRange(_line.Range, s));
            if (_street == null)
            {
                StatusCode = "X";
                ErrorCode = "1";
                ErrorString = "Address not found";
                DPVFootnotes = "A1";
                return 0;
            }
            _point = Records("Address").FirstOrDefault(p => p.A("Zip") == _street.A("Zip") && p.A("StreetName") == _line.StreetName && p.A("Number") == _line.Range);
            var units = _point.A("Units").Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries);
            DPVFootnotes = "AA" + (_point == null ? "M3" : units.Length == 0 || units.Contains(_line.SuiteNumber) ? "BB" : _line.SuiteNumber == "" ? "N1" : "CC");
            ErrorString = DPVFootnotes == "AAN1" ? "Suite number missing" : DPVFootnotes == "AACC" ? "Suite number not found" : "";
            _line.PreDirection = _street.A("PreDirection");
            _line.Suffix = _street.A("Suffix");
            _line.PostDirection = _street.A("PostDirection");
            Address = _line.Street;
            Suite = (_line.SuiteName + " " + _line.SuiteNumber).Trim();
            Zip = _street.A("Zip");
            var place = Records("Zip").FirstOrDefault(z => z.A("Zip") == Zip);
            City = place.A("City");
            State = place.A("State");
            StatusCode = "V";
            return 1;
        }

        private static bool InRange(string Number, XElement Street)
        {
            return int.TryParse(Number, out var n) && int.TryParse(Street.A("PrimaryRangeLow"), out var low) && int.TryParse(Street.A("PrimaryRangeHigh"), out var high)
                && n >= low && n <= high && (Street.A("PrimaryRangeOddEven") == "B" || Street.A("PrimaryRangeOddEven") == (n % 2 == 0 ? "E" : "O"));
        }

        public string Address { get; set; } = "";
        public string City { get; set; } = "";
        public string State { get; set; } = "";
        public string Zip { get; set; } = "";
        public string CountryCode { get; set; } = "";
        public string Suite { get; private set; } = "";
        public string ParsedAddressRange => _line.Range;
        public string ParsedPreDirection => _line.PreDirection;
        public string ParsedStreetName => _line.StreetName;
        public string ParsedSuffix => _line.Suffix;
        public string ParsedPostDirection => _line.PostDirection;
        public string ParsedSuiteName => _line.SuiteName;
        public string ParsedSuiteRange => _line.SuiteNumber;
        public string Plus4 => _street.A("Plus4Low");
        /// <summary>The last two digits of the address number.</summary>
        public string DeliveryPointCode => _street == null ? "" : (int.Parse(_line.Range) % 100).ToString("00");
        /// <summary>The digit that brings the sum of the ZIP, ZIP+4 and delivery point digits to a multiple of ten.</summary>
        public string DeliveryPointCheckDigit => _street == null ? "" : ((10 - (Zip + Plus4 + DeliveryPointCode).Sum(c => c - '0') % 10) % 10).ToString();
        public string AddressTypeCode => _street.A("AddressType");
        public string CarrierRoute => _street.A("CarrierRoute");
        public string CountyFips => _street.A("CountyFips");
        public string CMRA => _point.A("CMRA");
        public string RBDI => _point.A("RBDI");
        public string StatusCode { get; private set; } = "";
        public string ErrorCode { get; private set; } = "";
        public string ErrorString { get; private set; } = "";
        public string DPVFootnotes { get; private set; } = "";
    }

    /// <summary>
    /// Splits street lines (US, or Canadian) and last lines ("City, ST 12345-6789") into parts;
    /// 1 when a street name or a postal code is found.
    /// </summary>
    public class Parse : StandIn, IParse
    {
        private Line _line = new Line();

        public AddressObjectErrorCodes Initialize(string DataPath) => (AddressObjectErrorCodes)Load(DataPath);
        int IParse.Parse(string Address) => Split(Line.Of(Address, false));
        public int ParseCanadian(string Address) => Split(Line.Of(Address, true));

        private int Split(Line Parts)
        {
            _line = Parts;
            return _line.StreetName != "" ? 1 : 0;
        }

        public int LastLineParse(string LastLine)
        {
            var parts = (LastLine ?? "").ToUpperInvariant().Split(new[] { ',' }, 2);
            var rest = parts.Length > 1 ? parts[1].Trim() : "";
            var space = rest.IndexOf(' ');
            var code = (space < 0 ? "" : rest.Substring(space + 1)).Split('-');
            City = parts[0].Trim();
            State = space < 0 ? rest : rest.Substring(0, space);
            Zip = code[0].Trim();
            Plus4 = code.Length > 1 ? code[1].Trim() : "";
            return Zip != "" ? 1 : 0;
        }

        public string StreetName => _line.StreetName;
        public string Range => _line.Range;
        public string PreDirection => _line.PreDirection;
        public string PostDirection => _line.PostDirection;
        public string Suffix => _line.Suffix;
        public string SuiteName => _line.SuiteName;
        public string SuiteNumber => _line.SuiteNumber;
        public string City { get; private set; } = "";
        public string State { get; private set; } = "";
        public string Zip { get; private set; } = "";
        public string Plus4 { get; private set; } = "";
    }

    /// <summary>
    /// The street ranges of a ZIP whose street name (or whole street, "E MONROE ST") is the name
    /// given, or starts with it when Exact is false; FindStreetNext walks them.
    /// </summary>
    public class StreetData : StandIn, IStreetData
    {
        public AddressObjectErrorCodes Initialize(string DataPath, string IndexPath, string Reserved) => (AddressObjectErrorCodes)Load(DataPath);

        public int FindStreet(string StreetName, string Zip, bool Exact)
        {
            var name = (StreetName ?? "").Trim().ToUpperInvariant();
            return Find(Records("Street").Where(s => s.A("Zip") == Zip && new[] { s.A("StreetName"), string.Join(" ", new[] { s.A("PreDirection"), s.A("StreetName"), s.A("Suffix"), s.A("PostDirection") }.Where(p => p != "")) }
                .Any(n => Exact ? n == name : n.StartsWith(name))));
        }

        public int FindStreetNext() => Next();
        public string AddressType => Field();
        public string CarrierRoute => Field();
        public string Company => Field();
        public string CountyFips => Field();
        public string Plus4High => Field();
        public string Plus4Low => Field();
        public string PreDirection => Field();
        public string PostDirection => Field();
        public string PrimaryRangeHigh => Field();
        public string PrimaryRangeLow => Field();
        public string PrimaryRangeOddEven => Field();
        public string StreetName => Field();
        public string Suffix => Field();
        public string SuiteName => Field();
        public string SuiteRangeHigh => Field();
        public string SuiteRangeLow => Field();
        public string SuiteRangeOddEven => Field();
        public string Zip => Field();
    }

    /// <summary>
    /// The postal records of a ZIP, the first current after FindZip (whatever the mode), the others
    /// through FindZipNext.
    /// </summary>
    public class ZipCodeData : StandIn, IZipCodeData
    {
        public AddressObjectErrorCodes Initialize(string DataPath, string IndexPath, string Reserved) => (AddressObjectErrorCodes)Load(DataPath);
        public int FindZip(string Zip, int Mode) => Find(Records("Zip").Where(z => z.A("Zip") == Zip));
        public int FindZipNext() => Next();
        public string AreaCode => Field();
        public string Automation => Field();
        public string City => Field();
        public string CityAbbreviation => Field();
        public string CountyFips => Field();
        public string CountyName => Field();
        public string FacilityCode => Field();
        public string FinanceNumber => Field();
        public string Msa => Field();
        public string Pmsa => Field();
        public string State => Field();
        public string TimeZone => Field();
        public string TimeZoneCode => Field();
        public string ZipType => Field();
    }
}
