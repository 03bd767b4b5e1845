/*
 * Tests validator and geocoder 4 through the running services. They borrow the HTTP and JSON
 * helpers of MelissaTests and share WebProviderTests.Started as a class fixture. One test joins
 * chosen answer fields with "|" and compares the whole line; the other reads the expiration
 * endpoint for provider 4.
 */
using System.Linq;
using System.Net;
using Xunit;

namespace Geography.Tests
{
    /// <summary>
    /// Provider 4 (FENTARO) through the started services: the wrapper in FentaroZIPFOURce over the ZIPFOURce.dll
    /// stand-in (stubs/ZIPFOURce) and its data file.
    /// </summary>
    public class FentaroTests : IClassFixture<WebProviderTests.Started>
    {
        [Fact]
        public void Validator_4_cleanses_and_geocodes_a_known_address_and_does_not_validate_an_unknown_street()
        {
            var fields = new[] { "Address.IsValid", "Address.StreetAddress", "Address.StreetPreDir", "Address.StreetName", "Address.StreetSuffix", "Address.PostalCode",
                "Address.PostalCodeExtended", "Address.DeliveryPoint", "Address.CheckDigit", "ValidateResultList[0].DPVResult", "LatLong.Latitude", "LatLong.Longitude" };
            // SelectToken resolves each dotted path, with [0] indexing the result list. Missing
            // tokens join as empty strings, which is why the unknown street gives a run of empty
            // fields.
            string Validate(string street) => string.Join("|", fields.Select(MelissaTests.Json("AddressService.svc/addresses",
                new { Address = MelissaTests.Address(street, "62701"), Validator = 4, Geocoder = 4 }).SelectToken));

            Assert.Equal("True|121 E Monroe St|E|Monroe|St|62701|1403|21|3|Y|39.80099|-89.649332", Validate("121 East Monroe Street"));
            Assert.StartsWith("False|||||||||", Validate("121 Nowhere St"));
        }

        [Fact]
        public void The_FENTARO_expiration_date_is_the_soonest_of_its_data_dates()
        {
            var (status, body) = MelissaTests.Call("AddressService.svc/expirations/4");
            Assert.Equal(HttpStatusCode.OK, status);
            // The leading ">" ties the date to the start of an element's text in the body.
            Assert.Contains(">2031-03-31T00:00:00", body);
        }
    }
}
