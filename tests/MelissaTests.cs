/*
 * Integration tests of the Melissa-backed operations: parsing, street ranges, postal code details
 * and validation, address validation with suite checks, expiration dates and phone validation.
 * Most go over HTTP to hosts that each test opens and closes; a few use the library classes
 * directly. Call, Json and Address are internal static helpers that FentaroTests also uses. Call
 * sends a fixed application code and a JSON content type, and returns the status with either the
 * body or, on an HTTP error, the status description.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.ServiceModel;
using CYNONOR.AddressValidation;
using CYNONOR.AddressValidation.Adapters;
using CYNONOR.AddressValidation.Base;
using CYNONOR.Services.Geography.Web;
using Newtonsoft.Json.Linq;
using Xunit;

namespace Geography.Tests
{
    /// <summary>
    /// The Melissa jobs through the started services and the library: COM activation through
    /// stubs/MelissaInterop's libole32.so, the stand-in objects and their data file.
    /// </summary>
    public class MelissaTests : IDisposable
    {
        readonly List<ServiceHost> _hosts;

        /// <summary>
        /// xUnit creates a new instance per test, so the hosts are opened here and closed in
        /// Dispose around each test.
        /// </summary>
        public MelissaTests()
        {
            Program.Initialize();
            _hosts = Program.OpenHosts();
        }

        public void Dispose() => _hosts.ForEach(h => h.Close());

        internal static (HttpStatusCode Status, string Body) Call(string path, object body = null)
        {
            using (var client = new WebClient())
            {
                // The code is fixed, so every request made through this helper is made as the same
                // application.
                client.Headers["AppCode"] = "3f2504e0-4f89-11d3-9a0c-0305e82c3301";
                client.Headers[HttpRequestHeader.ContentType] = "application/json";
                try
                {
                    var url = "http://127.0.0.1:8091/" + path;
                    // The body object is serialised with JToken.FromObject, so its property names
                    // become the JSON field names. A null body makes a GET instead of a POST.
                    return (HttpStatusCode.OK, body == null ? client.DownloadString(url) : client.UploadString(url, JToken.FromObject(body).ToString()));
                }
                catch (WebException ex) when (ex.Response is HttpWebResponse response)
                {
                    // The status description takes the body's place, and the Canadian parse check
                    // compares against it.
                    return (response.StatusCode, response.StatusDescription);
                }
            }
        }

        /// <summary>
        /// Json parses whatever Call returned, so after an HTTP error it tries to parse the status
        /// description, and JToken.Parse throws.
        /// </summary>
        internal static JToken Json(string path, object body) => JToken.Parse(Call(path, body).Body);

        /// <summary>
        /// City and state are fixed; only the street, ZIP and country vary between tests.
        /// </summary>
        internal static object Address(string street, string zip, string country = "US") =>
            new { StreetAddress = street, City = "Springfield", StateProvince = "IL", PostalCode = zip, CountryCode = country };

        [Fact]
        public void Parsing_splits_a_US_address_with_its_unit_and_refuses_a_Canadian_one()
        {
            var parsed = Json("AddressService.svc/addresses/parsed", Address("210 East Capitol Avenue Apt 2", "62701"));
            // The nine fields are joined with "|" so a single string compare checks them all. The
            // expected values come back upper-cased and abbreviated.
            Assert.Equal("210|E|CAPITOL|AVE|APT|2|SPRINGFIELD|IL|62701", string.Join("|", new[] { "StreetNumber", "StreetPreDir", "StreetName", "StreetSuffix", "UnitType", "UnitNumber", "City", "StateProvince", "PostalCode" }.Select(f => parsed[f])));

            // The service is expected to refuse the CA address with BadRequest.
            // MelissaAddressParse, called directly, still splits the same address into its parts.
            Assert.Equal((HttpStatusCode.BadRequest, "The Address cannot be processed."), Call("AddressService.svc/addresses/parsed", Address("1203-100 King St W", "M5X 1A9", "CA")));
            using (var parser = new MelissaAddressParse("MelissaData"))
            {
                var canadian = parser.ParseAddress(new ParsedAddress { StreetAddress = "1203-100 King St W", City = "Toronto", StateProvince = "ON", PostalCode = "M5X 1A9", CountryCode = "CA" });
                Assert.Equal(("100", "KING", "ST", "W", "1203", "M5X 1A9"), (canadian.StreetNumber, canadian.StreetName, canadian.StreetSuffix, canadian.StreetPostDir, canadian.UnitNumber, canadian.PostalCode));
            }
        }

        [Fact]
        public void Streets_lists_the_ranges_of_a_street_and_nothing_for_an_unknown_one()
        {
            var ranges = Json("AddressService.svc/streets", new { StreetName = "Monroe", PostalCode = "62701", CountryCode = "US" })["StreetRangeList"];
            // Each range is flattened to low-high number, odd/even flag, lowest ZIP4 and carrier
            // route.
            Assert.Equal(new[] { "100-198 E 1234 C001", "101-199 O 1403 C001" }, ranges.Select(r => $"{r["StreetNumberLow"]}-{r["StreetNumberHigh"]} {r["StreetNumberOddEven"]} {r["Zip4Low"]} {r["CarrierRoute"]}"));
            Assert.Empty(Json("AddressService.svc/streets", new { StreetName = "Nowhere", PostalCode = "62701", CountryCode = "US" })["StreetRangeList"]);
        }

        [Fact]
        public void Postal_codes_gives_the_details_of_a_known_ZIP_and_an_empty_entry_for_an_unknown_one()
        {
            // The codes are posted as a JSON array, and the answer keeps their order. The unknown
            // code still gets an entry, with its ZipCode and a null City.
            var details = Json("PostalCodeService.svc/US/postalcodes", new[] { "60601", "99999" });
            Assert.Equal("60601 CHICAGO IL COOK 312 CENTRAL", $"{details[0]["ZipCode"]} {details[0]["City"]} {details[0]["State"]} {details[0]["CountyName"]} {details[0]["AreaCode"]} {details[0]["TimeZone"]}");
            Assert.Equal("99999", (string)details[1]["ZipCode"]);
            Assert.Null((string)details[1]["City"]);
        }

        [Fact]
        public void Postal_code_validation_sorts_good_bad_and_duplicate_codes_and_logs_them_when_enabled()
        {
            // tests/App.config keeps EnableLogging off; it is on for this call only.
            Settings.With("EnableLogging=true", () =>
            {
                // The input has a repeated code, an unknown five-digit code and a four-digit code.
                // The expected good list holds the distinct valid codes in ascending order, the
                // bad list keeps input order, and the repeated code is listed once.
                var result = Json("PostalCodeService.svc/US/postalcodevalidate", new[] { "62702", "99999", "62701", "6270", "62702" });
                Assert.Equal(("62701,62702", "99999,6270", "62702"), ((string)result["PostalCodeList"], (string)result["PostalCodeListBad"], (string)result["PostalCodeListDuplicate"]));
            });
            // The file is read after With returns. The expected line holds the quoted data version
            // text and the raw input list, followed by the bad, duplicate and good lists.
            var log = File.ReadAllLines(Path.Combine("/tmp/geography-tests/Logs", $"ZipCodeValidationLog_{DateTime.Now:yyyyMM}.csv"));
            Assert.Contains(log, l => l.Contains("\"Build: 2406.1, Database Date: 06/15/2024\",\"62702,99999,62701,6270,62702\",\"99999,6270\",\"62702\",\"62701,62702\""));
        }

        [Fact]
        public void Validator_3_cleanses_a_valid_address_explains_an_invalid_one_and_checks_the_suite()
        {
            // Validate posts one address with validator and geocoder 3 and the ValidateSuite flag.
            // Show joins the chosen token paths with "|".
            JToken Validate(string street, bool suite) => Json("AddressService.svc/addresses", new { Address = Address(street, "62701"), Validator = 3, Geocoder = 3, ValidateSuite = suite });
            string Show(JToken r, params string[] fields) => string.Join("|", fields.Select(f => r.SelectToken(f)));

            Assert.Equal("True|120 E MONROE ST|62701|1234|20|2|C001|17167|B|AABB|Y|39.80115", Show(Validate("120 East Monroe Street", false),
                "Address.IsValid", "Address.StreetAddress", "Address.PostalCode", "Address.PostalCodeExtended", "Address.DeliveryPoint", "Address.CheckDigit",
                "Address.CarrierRoute", "Address.CountyFIPS", "Address.DeliveryType", "ValidateResultList[0].DPVFootnotes", "ValidateResultList[0].DPVResult", "LatLong.Latitude"));
            Assert.Equal("False|A1|Address not found", Show(Validate("999 Nowhere Rd", false), "Address.IsValid", "ValidateResultList[0].DPVFootnotes", "ValidateErrorString"));
            // The same street passes without the suite check. With ValidateSuite set, its
            // footnotes stay the same but it fails with an error string.
            Assert.Equal("True|AAN1", Show(Validate("210 E Capitol Ave", false), "Address.IsValid", "ValidateResultList[0].DPVFootnotes"));
            Assert.Equal("False|AAN1|Suite number missing", Show(Validate("210 E Capitol Ave", true), "Address.IsValid", "ValidateResultList[0].DPVFootnotes", "ValidateErrorString"));
        }

        [Fact]
        public void The_Melissa_expiration_date_is_the_sooner_of_the_data_files_dates()
        {
            var (status, body) = Call("AddressService.svc/expirations/3");
            Assert.Equal(HttpStatusCode.OK, status);
            // With ">" on one side and "<" on the other, the date must be an element's whole text.
            Assert.Contains(">2031-06-30T00:00:00<", body);
        }

        [Fact]
        public void Phone_validation_keeps_a_number_in_service_corrects_an_area_code_from_the_ZIP_and_FindZipRecords_lists_every_record()
        {
            var valid = new Phone("(217) 753-0100 x12", "62701", true);
            // With true as the third argument the lookup runs. A number that already passes keeps
            // its digits, and Corrected stays false.
            Assert.Equal((true, false, "217-753-0100 x12"), (valid.IsValid, valid.Corrected, valid.FormattedPhone));
            var corrected = new Phone("312-522-0142", "62701", true);
            // This number's area code is replaced by one that fits the ZIP, and it is reported
            // valid with Corrected true.
            Assert.Equal((true, true, "217-522-0142"), (corrected.IsValid, corrected.Corrected, corrected.FormattedPhone));

            using (var zip = new MelissaZip("MelissaData"))
            {
                // FindZipRecords gives one entry per record for the ZIP, here two with different
                // cities, in the data's order.
                Assert.Equal(new[] { "SPRINGFIELD", "GRANDVIEW" }, zip.FindZipRecords("62702").Select(z => z.City));
            }
        }
    }
}
