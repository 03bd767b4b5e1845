/*
 * Posts JSON address requests to the program's services and checks how each numbered provider
 * validates and geocodes them. A class fixture opens the hosts once for the whole class and reads
 * the code of an active application from the database to send as the AppCode header. Settings.With
 * changes AddressValidation settings for one test and restores them in a finally block. Some tests
 * also reach private static fields by reflection or call a stored procedure. One class calls the
 * library's composite directly, without the services.
 */
using System;
using System.Collections.Generic;
using System.Configuration;
using System.Data;
using System.Data.SqlClient;
using System.IO;
using System.Linq;
using System.Net;
using System.Reflection;
using System.Runtime.Serialization.Json;
using System.ServiceModel;
using CYNONOR.AddressValidation;
using CYNONOR.AddressValidation.Base;
using CYNONOR.AddressValidation.Cache;
using CYNONOR.Data.EntityFramework.UnitOfWork;
using CYNONOR.Services.Core.Model;
using CYNONOR.Services.Geography.Web;
using StructureMap;
using Xunit;
using Model = CYNONOR.Services.Geography.Core.Model;

namespace Geography.Tests
{
    /// <summary>
    /// POST addresses to the started services with the web providers, which the web services
    /// stand-in (stubs/WebServicesStandIn, started by .ci/run) answers from its gazetteer.
    /// </summary>
    public class WebProviderTests : IClassFixture<WebProviderTests.Started>
    {
        /// <summary>
        /// Pipe-separated addresses. The theory below expects only Good to be valid and geocoded,
        /// while OnStreet and InPostalCode get the provider's street-level or postal-code-level
        /// code.
        /// </summary>
        internal const string Good = "1600 Pennsylvania Ave NW|Washington|DC|20500", OnStreet = "1 S Wacker Dr|Chicago|IL|60606", InPostalCode = "9 Nowhere Rd|Chicago|IL|60606";
        readonly Started _started;

        public WebProviderTests(Started started) { _started = started; }

        [Theory]
        [InlineData(7, Good, "Good")]
        [InlineData(7, OnStreet, "RoadBlock")]
        [InlineData(7, InPostalCode, "Postcode1")]
        [InlineData(8, Good, "PointAddress")]
        [InlineData(8, OnStreet, "StreetName")]
        [InlineData(8, InPostalCode, "Postal")]
        [InlineData(9, Good, "street_address")]
        [InlineData(9, OnStreet, "route")]
        [InlineData(9, InPostalCode, "postal_code")]
        [InlineData(1, Good, "0")]
        [InlineData(1, "PO Box 12|Chicago|IL|60606", "-1")] // refused before the call: no match code
        public void A_web_provider_validates_and_geocodes_an_address_it_matches_to_the_building_only(int provider, string address, string providerCode)
        {
            // Uses the same provider number for validating and for geocoding.
            var result = Post(provider, provider, address);

            var validation = result.ValidateResultList[0];
            // The provider's own code is accepted in any of the result code, the description or
            // the address type.
            Assert.Contains(providerCode, new[] { validation.ResultCode, validation.ResultDescription, validation.Address.AddressType });
            Assert.Equal(address == Good, validation.IsValid);
            if (address == Good)
            {
                // With the rooftop flag on, the good address is expected to give lat/long source
                // 'R'.
                Assert.Equal((provider, provider, 38.897676m, 'R'), (result.Validator, result.Geocoder, result.LatLong.Latitude, result.LatLong.LatLongSource));
            }
            else
            {
                Assert.Null(result.LatLong);
            }
        }

        [Fact]
        public void MapPoint_validates_a_USA_address_it_has_just_geocoded_with_its_address_fields()
        {
            var factory = new AddressProcessorFactory();
            var address = new AddressCleansed { StreetAddress = "1 Microsoft Way", City = "Redmond", StateProvince = "WA", PostalCode = "98052", CountryCode = "USA" };

            // Calls the factory in-process with the address fields as given; the address is
            // geocoded before it is validated.
            Assert.True(factory.GeocoderGet(ResultProvider.MapPointWebService).Geocode(address).IsValid);
            var validated = factory.ValidatorGet(ResultProvider.MapPointWebService).Validate(address);
            Assert.Equal((true, "1 Microsoft Way", "98052", "6399"), (validated.IsValid, validated.Address.StreetAddress, validated.Address.PostalCode, validated.Address.PostalCodeExtended));
        }

        [Fact]
        public void DOTS_validates_a_Canadian_address_and_counts_it_and_gives_its_error_for_an_unknown_one()
        {
            // The count procedure adds one each time MonthCount calls it. If before is N, the
            // valid post below adds 1 and the second MonthCount call adds 1, giving N + 2.
            var before = MonthCount();
            // The fifth field sets the country to CA; provider 5 validates and provider 7
            // geocodes.
            var valid = Post(5, 7, "111 Wellington St|Ottawa|ON|K1A 0A9|CA");
            var after = MonthCount();
            var refused = Post(5, 7, "1 Nowhere Rd|Ottawa|ON|K1A 0A9|CA").ValidateResultList[0];

            Assert.Equal((true, "K1A", "0A9", 5, 7), (valid.Address.IsValid, valid.Address.PostalCode, valid.Address.PostalCodeExtended, valid.Validator, valid.Geocoder));
            Assert.Equal(before + 2, after); // the service's count between the two of this test
            // An unknown Canadian address comes back invalid, with code "4" and its description.
            Assert.Equal((false, "4", "Address not found"), (refused.IsValid, refused.ResultCode, refused.ResultDescription));
        }

        [Theory]
        [InlineData("false")]
        [InlineData("true")]
        public void The_composite_asks_the_providers_in_the_configured_order_and_takes_the_first(string multiThreading)
        {
            // Runs once with multi-threading off and once with it on; both runs must give the same
            // order and pick.
            Settings.With("ValidateProviderOrder=9,7,8;GeocodeProviderOrder=9,7,8;EnableMultiThreading=" + multiThreading, () =>
            {
                // Provider 6's result names provider 9, the first in the configured order, as both
                // validator and geocoder.
                var result = Post(6, 6, Good);

                Assert.Equal((9, 9), (result.Validator, result.Geocoder));
                // Sub-results follow the configured order 9, 7, 8 in both threading modes.
                Assert.Equal(new[] { 9, 7, 8 }, result.ValidateResultList[0].SubResults.Select(r => r.ResultProvider));
                Assert.Equal(new[] { 9, 7, 8 }, result.GeocodeResultList[0].SubResults.Select(r => r.ResultProvider));
                // All three providers accept the address, so the choice of 9 comes from the order,
                // not from the others failing.
                Assert.All(result.ValidateResultList[0].SubResults, r => Assert.True(r.IsValid));
            });
        }

        [Fact]
        public void Without_IdentifyRooftopLatLongs_a_rooftop_source_is_given_as_an_address_one()
        {
            // With the rooftop flag off, the result that the theory expects to carry 'R' must
            // carry 'A' instead.
            var result = Post(7, 7, Good, Rooftop: false);

            Assert.Equal(('A', 'A'), (result.LatLong.LatLongSource, result.GeocodeResultList[0].LatLong.LatLongSource));
        }

        [Fact]
        public void With_caching_a_repeated_call_is_answered_from_the_cache_until_it_is_purged()
        {
            Settings.With("EnableCaching=true", () =>
            {
                // A cached answer repeats the first ResultDate, so equal dates mean the second
                // call came from the cache.
                DateTime Answered() => Post(9, 9, Good).ValidateResultList[0].ResultDate;
                // Purging first keeps an entry left by an earlier run from answering the first
                // call.
                AddressCacheDatabaseManager.PurgeDatabase();

                var first = Answered();
                Assert.Equal(first, Answered());
                AddressCacheDatabaseManager.PurgeDatabase();
                Assert.NotEqual(first, Answered());
            });
        }

        [Fact]
        public void With_logging_each_result_gets_a_line_in_the_address_validation_log()
        {
            var file = Path.Combine("/tmp/geography-tests/Logs", $"AddressValidationLog_{DateTime.Now:yyyyMM}.csv");
            // Counts the lines already in this month's file, so that only lines written by this
            // post are checked.
            var before = File.Exists(file) ? File.ReadAllLines(file).Length : 0;

            Settings.With("EnableLogging=true", () => Post(7, 7, Good));

            // Drops header lines that start with "ResultProvider".
            var lines = File.ReadAllLines(file).Skip(before).Where(l => !l.StartsWith("ResultProvider"));
            // Expects exactly two new lines, both for provider 7, with second fields 1 and 2.
            Assert.Equal(new[] { "7,1,", "7,2," }, lines.Select(l => l.Substring(0, 4)));
            Assert.All(lines, l => Assert.Contains("\"1600 Pennsylvania Ave NW\",\"Washington\",\"DC\",\"20500\",\"0005\"", l));
        }

        [Fact]
        public void For_storage_Esri_asks_for_a_new_token_when_its_token_is_refused()
        {
            // Reaches the internal geocoder type and its private static token fields by
            // reflection.
            var geocoder = typeof(AddressProcessorFactory).Assembly.GetType("CYNONOR.AddressValidation.Adapters.EsriGeocoder");
            var token = geocoder.GetField("_token", BindingFlags.NonPublic | BindingFlags.Static);
            var accessToken = token.FieldType.GetProperty("access_token");
            // Builds a token through its non-public constructor and gives it the access token
            // "unknown".
            var stale = Activator.CreateInstance(token.FieldType, true);
            accessToken.SetValue(stale, "unknown");
            token.SetValue(null, stale);
            // Sets the expiration an hour ahead, so the geocoder keeps the planted token instead
            // of renewing it because of age.
            geocoder.GetField("_tokenExpiration", BindingFlags.NonPublic | BindingFlags.Static).SetValue(null, DateTime.Now.AddHours(1));

            Settings.With("EsriForStorage=true", () => Assert.True(Post(8, 8, Good).ValidateResultList[0].IsValid));

            // A different access token after the post shows the refused token was replaced.
            Assert.NotEqual("unknown", accessToken.GetValue(token.GetValue(null)));
        }

        /// <summary>Address as "street|city|state|postal code[|country]", US unless given.</summary>
        Model.AddressResult Post(int validator, int geocoder, string address, bool Rooftop = true)
        {
            // Only four fields means the country defaults to "US".
            var f = address.Split('|');
            var request = new Model.AddressRequest
            {
                Validator = validator, Geocoder = geocoder, IdentifyRooftopLatLongs = Rooftop,
                Address = new Model.Address { StreetAddress = f[0], City = f[1], StateProvince = f[2], PostalCode = f[3], CountryCode = f.Length > 4 ? f[4] : "US" }
            };
            var body = new MemoryStream();
            // Serializes with the same data contract types the service reads.
            new DataContractJsonSerializer(typeof(Model.AddressRequest)).WriteObject(body, request);
            using (var client = new WebClient())
            {
                client.Headers["AppCode"] = _started.AppCode;
                client.Headers[HttpRequestHeader.ContentType] = "application/json";
                // UploadData POSTs the JSON bytes to the addresses operation.
                var reply = client.UploadData("http://127.0.0.1:8091/AddressService.svc/addresses", body.ToArray());
                return (Model.AddressResult)new DataContractJsonSerializer(typeof(Model.AddressResult)).ReadObject(new MemoryStream(reply));
            }
        }

        /// <summary>This month's DOTS count, after the count procedure adds one.</summary>
        static int MonthCount()
        {
            // Connects with the "Geography.Connection" connection string from the test
            // configuration.
            using (var connection = new SqlConnection(ConfigurationManager.ConnectionStrings["Geography.Connection"].ConnectionString))
            using (var command = new SqlCommand("uspCanadaValidationIncrementCount", connection) { CommandType = CommandType.StoredProcedure })
            {
                connection.Open();
                using (var reader = command.ExecuteReader())
                {
                    // Reads only the first row; TotalMonthCount is taken from it.
                    reader.Read();
                    return Convert.ToInt32(reader["TotalMonthCount"]);
                }
            }
        }

        /// <summary>The program's services, opened in-process, and the code of an active application in the database.</summary>
        public class Started : IDisposable
        {
            public readonly string AppCode;
            readonly List<ServiceHost> _hosts;

            public Started()
            {
                // Mono's settings provider finds no configuration in the test host (it has no entry
                // assembly), so the MapPoint URL of tests/App.config is set here.
                var settings = (ApplicationSettingsBase)typeof(AddressProcessorFactory).Assembly.GetType("CYNONOR.AddressValidation.Properties.Settings").GetProperty("Default").GetValue(null);
                // Opens the test host's configuration file and reads the section named after the
                // settings class.
                var file = new ExeConfigurationFileMap { ExeConfigFilename = AppDomain.CurrentDomain.SetupInformation.ConfigurationFile };
                var section = ConfigurationManager.OpenMappedExeConfiguration(file, ConfigurationUserLevel.None).GetSection("applicationSettings/" + settings.GetType().FullName);
                foreach (SettingElement setting in ((ClientSettingsSection)section).Settings)
                {
                    // Copies each setting's stored XML text into the settings object.
                    settings[setting.Name] = setting.Value.ValueXml.InnerText;
                }
                // The container has to be initialized before the unit of work factory can be
                // resolved from it.
                Program.Initialize();
                using (var uow = ObjectFactory.GetInstance<IUnitOfWorkFactory>().Create("ServiceContext"))
                {
                    // Takes the first active application; with none in the database, First throws
                    // and the fixture fails.
                    AppCode = uow.Query<Application>().Where(a => a.IsActive).Select(a => a.AppCode).First().ToString();
                }
                _hosts = Program.OpenHosts();
            }

            /// <summary>
            /// Runs once after every test in the class, freeing port 8091.
            /// </summary>
            public void Dispose() => _hosts.ForEach(h => h.Close());
        }
    }

    /// <summary>The library's composite over the web providers, called directly.</summary>
    public class WebProviderLibraryTests
    {
        [Fact]
        public void The_library_composite_validates_and_geocodes_with_and_without_the_suite_check()
        {
            // Builds the library's input type from the same pipe format, always with country US.
            static AddressCleansed Input(string address)
            {
                var f = address.Split('|');
                return new AddressCleansed { StreetAddress = f[0], City = f[1], StateProvince = f[2], PostalCode = f[3], CountryCode = "US" };
            }

            // Only the provider order is set, so multi-threading keeps its configured value.
            Settings.With("ValidateProviderOrder=9,7,8;GeocodeProviderOrder=9,7,8", () =>
            {
                using (var composite = new AddressProcessorComposite())
                {
                    // Both calls, with and without the suite check, must give the same validated
                    // and geocoded result.
                    foreach (var result in new[] { composite.ValidateAndGeocode(Input(WebProviderTests.Good)), composite.ValidateAndGeocodeWithSuite(Input(WebProviderTests.Good)) })
                    {
                        Assert.Equal((true, true, ResultProvider.Google, ResultProvider.Google, 38.897676m),
                            (result.IsValid, result.IsGeocoded, result.ValidatedBy, result.GeocodedBy, result.LatLong.Latitude));
                    }
                    var unknown = composite.ValidateAndGeocode(Input(WebProviderTests.InPostalCode));
                    // An address the providers know only by postal code is neither valid nor
                    // geocoded.
                    Assert.Equal((false, false), (unknown.IsValid, unknown.IsGeocoded));
                }
            });
        }
    }

    static class Settings
    {
        /// <summary>Runs the test with the given AddressValidation settings ("key=value;..."), then puts the old values back.</summary>
        public static void With(string settings, Action test)
        {
            // The section that GetSetting reads (ConfigurationManager may hand out another once System.Web has started).
            var config = ((AddressValidationConfig)typeof(AddressValidationConfig).GetField("_config", BindingFlags.NonPublic | BindingFlags.Static).GetValue(null)).Settings;
            // Splits "key=value;..." into key and value pairs.
            var values = settings.Split(';').Select(s => s.Split('=')).ToList();
            // Remembers the current values, with null for keys that are not set.
            var old = values.ToDictionary(v => v[0], v => config[v[0]]?.Value);
            // Removes and then re-adds the key. A null value leaves it removed, so a key that was
            // absent before is absent again after.
            void Set(string key, string value) { config.Remove(key); if (value != null) config.Add(key, value); }
            try
            {
                // Restoring sits in finally, so a failing assertion in the test still puts the old
                // values back.
                values.ForEach(v => Set(v[0], v[1]));
                test();
            }
            finally
            {
                foreach (var v in old) Set(v.Key, v.Value);
            }
        }
    }
}
