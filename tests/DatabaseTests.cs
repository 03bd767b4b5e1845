/*
 * Integration tests that start the program's service hosts and call them over HTTP with a
 * WebClient. They check both the JSON answers and the rows the services write to the Log.Service
 * and Log.AddressService tables. The constructor records the highest ServiceLogID before each
 * test, and NewServiceLogs reads only rows above it, so each test sees just the log entries its
 * own calls produced. Call returns the status and body instead of throwing on an HTTP error,
 * Values pulls string fields out of JSON with a regular expression, and Rows runs a parameterised
 * query through ADO.NET.
 */
using System;
using System.Collections.Generic;
using System.Configuration;
using System.Data.SqlClient;
using System.Linq;
using System.Net;
using System.Reflection;
using System.ServiceModel;
using System.Text.RegularExpressions;
using CYNONOR.AddressValidation.Base;
using CYNONOR.Services.Geography.Web;
using Xunit;

namespace Geography.Tests
{
    /// <summary>
    /// The jobs that read and write the database, through the started services. tests/App.config
    /// points at the SQL Server stand-in, which .ci/run starts over PostgreSQL with db/'s sample data.
    /// </summary>
    public class DatabaseTests : IDisposable
    {
        /// <summary>
        /// Application codes sent in the AppCode header. Active is Call's default; the
        /// authorisation theory expects Inactive and an unknown code to be refused.
        /// </summary>
        const string Active = "3f2504e0-4f89-11d3-9a0c-0305e82c3301", Inactive = "7c9e6679-7425-40de-944b-e07fc1f90ae7";
        readonly List<ServiceHost> _hosts;
        readonly int _lastLogID;

        public DatabaseTests()
        {
            // xUnit creates a new instance for each test, so the hosts are opened here and closed
            // in Dispose around every single test.
            Program.Initialize();
            _hosts = Program.OpenHosts();
            // coalesce turns the max of an empty table into 0, so on an empty table every row
            // written later counts as new. The cast expects the value to come back as an int.
            _lastLogID = (int)Rows("select coalesce(max(ServiceLogID), 0) from Log.Service").Single()[0];
        }

        /// <summary>
        /// Closing every host lets the next test's constructor open them again.
        /// </summary>
        public void Dispose() => _hosts.ForEach(h => h.Close());

        [Fact]
        public void The_lists_of_states_counties_and_DMAs_come_from_the_database()
        {
            // The states are compared as one exact JSON string, so field order and spacing matter.
            // Counties and DMAs are checked only by their Name and DMAName values, in order.
            Assert.Equal("[{\"Code\":\"IL\",\"Name\":\"Illinois\"},{\"Code\":\"IN\",\"Name\":\"Indiana\"},{\"Code\":\"WI\",\"Name\":\"Wisconsin\"}]",
                Call("GeographyService.svc/US/states").Body);
            Assert.Equal(new[] { "Cook", "DuPage", "Sangamon" }, Values(Call("GeographyService.svc/US/IL/counties").Body, "Name"));
            Assert.Equal(new[] { "Madison", "Milwaukee" }, Values(Call("GeographyService.svc/US/WI/dmas").Body, "DMAName"));
            // Expects one row per call, in the order the calls were made.
            Assert.Equal(new[] { "4 1 GetStates", "4 1 GetCounties", "4 1 GetDMAs" }, NewServiceLogs());
        }

        [Theory]
        [InlineData("62701", "Springfield", "IL")]
        [InlineData("99999", "", "")]
        public void City_and_state_of_a_ZIP_come_from_the_stored_procedure(string zip, string city, string state)
        {
            // Values matches only quoted strings and Single() needs exactly one match. So for an
            // unknown ZIP, City and State must come back as empty strings, not as missing or null
            // fields.
            var body = Call($"PostalCodeService.svc/US/postalcodes/{zip}/state/city").Body;

            Assert.Equal(new[] { city, state }, new[] { Values(body, "City").Single(), Values(body, "State").Single() });
            Assert.Equal(new[] { "2 1 CityStateGet" }, NewServiceLogs());
        }

        [Theory]
        [InlineData("62701", "\"1234\"", "{\"LatLongSource\":\"A\",\"Latitude\":39.801150,\"Longitude\":-89.650110}")]
        [InlineData("60601", "\"5003\"", "{\"LatLongSource\":\"P\",\"Latitude\":41.885310,\"Longitude\":-87.621730}")]
        [InlineData("53703", "\"3002\"", "{\"LatLongSource\":\"P\",\"Latitude\":43.076020,\"Longitude\":-89.382870}")]
        [InlineData("62701", "null", "{\"LatLongSource\":\"P\",\"Latitude\":39.800130,\"Longitude\":-89.649270}")]
        [InlineData("60602", "null", "{\"LatLongSource\":\"N\",\"Latitude\":0,\"Longitude\":0}")]
        [InlineData("99999", "null", "{\"LatLongSource\":\"N\",\"Latitude\":0,\"Longitude\":0}")]
        public void Latlongs_of_a_ZIP_and_ZIP4_come_from_the_database(string zip, string zip4, string expected)
        {
            // zip4 goes into the JSON unquoted, so the quoted rows send a string and the other
            // rows send JSON null. When nothing is found, the expected answer has source N and
            // zero coordinates.
            Assert.Equal(expected, Call("AddressService.svc/latlongs", $"{{\"CountryCode\":\"US\",\"PostalCode\":\"{zip}\",\"PostalCodeExtended\":{zip4}}}").Body);
            Assert.Equal(new[] { "1 1 Geocode" }, NewServiceLogs());
        }

        [Fact]
        public void An_address_is_geocoded_by_the_Melissa_database_lookup_and_logged()
        {
            // The composite validator (6) with empty provider orders, as the started program has them.
            var field = typeof(AddressValidationConfig).GetField("_config", BindingFlags.Static | BindingFlags.NonPublic);
            // The configured object is saved here and put back in finally. A failed call therefore
            // cannot leave later tests with the copy that lacks the two order settings.
            var configured = (AddressValidationConfig)field.GetValue(null);
            var config = new AddressValidationConfig();
            // Every setting except the two provider orders is copied into a new config, which
            // replaces the static instance while the call runs.
            foreach (var key in configured.Settings.AllKeys.Except(new[] { "ValidateProviderOrder", "GeocodeProviderOrder" })) config.Settings.Add(key, configured.Settings[key].Value);
            field.SetValue(null, config);
            string body;
            try
            {
                body = Call("AddressService.svc/addresses", "{\"Address\":{\"StreetAddress\":\"200 E Adams St\",\"City\":\"Springfield\",\"StateProvince\":\"IL\",\"PostalCode\":\"62701\",\"CountryCode\":\"US\"},\"Validator\":6,\"Geocoder\":3}").Body;
            }
            finally
            {
                field.SetValue(null, configured);
            }

            // Substring checks on the raw body tie this test to the serializer's field order and
            // number formatting.
            Assert.Contains("\"Geocoder\":3,\"LatLong\":{\"LatLongSource\":\"P\",\"Latitude\":39.800130,\"Longitude\":-89.649270}", body);
            Assert.Contains("\"ResultProviderVersion\":\"2024.06\"", body);
            Assert.Equal(new[] { "1 1 ValidateAndGeocode" }, NewServiceLogs());
            // The join limits the AddressService log to rows under Service entries written since
            // the baseline. Single() fails if the call logged no row or more than one.
            var log = Rows("select a.Validator, a.Geocoder, a.Address, a.PostalCode from Log.AddressService a join Log.Service s on s.ServiceLogID = a.ServiceLogID where s.ServiceLogID > @id", _lastLogID).Single();
            Assert.Equal(new object[] { 6, 3, "200 E Adams St", "62701" }, log);
        }

        [Theory]
        [InlineData(Active, HttpStatusCode.OK)]
        [InlineData(Inactive, HttpStatusCode.Unauthorized)]
        [InlineData("00000000-0000-0000-0000-000000000001", HttpStatusCode.Unauthorized)]
        public void Only_an_active_application_code_passes_and_only_its_call_is_logged(string appCode, HttpStatusCode expected)
        {
            Assert.Equal(expected, Call("GeographyService.svc/US/states", appCode: appCode).Status);
            // A refused call is expected to leave no Log.Service row at all.
            Assert.Equal(expected == HttpStatusCode.OK ? new[] { "4 1 GetStates" } : new string[0], NewServiceLogs());
        }

        /// <summary>
        /// A null body makes a GET through DownloadString. Any other body makes a POST through
        /// UploadString with a JSON content type.
        /// </summary>
        static (HttpStatusCode Status, string Body) Call(string path, string body = null, string appCode = Active)
        {
            using (var client = new WebClient())
            {
                client.Headers["AppCode"] = appCode;
                if (body != null) client.Headers[HttpRequestHeader.ContentType] = "application/json";
                var url = "http://127.0.0.1:8091/" + path;
                try
                {
                    // Reaching this return means no WebException was thrown, so the status is set
                    // to OK rather than read from a response.
                    return (HttpStatusCode.OK, body == null ? client.DownloadString(url) : client.UploadString(url, body));
                }
                catch (WebException ex) when (ex.Response is HttpWebResponse response)
                {
                    // Only WebExceptions that carry an HTTP response are caught, and their status
                    // is returned with a null body. Failures that have no response still throw.
                    return (response.StatusCode, null);
                }
            }
        }

        /// <summary>
        /// Only string-valued fields match. A name absent from the JSON simply yields an empty
        /// array.
        /// </summary>
        static string[] Values(string json, string name) =>
            Regex.Matches(json, $"\"{name}\":\"([^\"]*)\"").Cast<Match>().Select(m => m.Groups[1].Value).ToArray();

        /// <summary>"ServiceID ApplicationID ServiceOperation" of each Log.Service row written since the test began.</summary>
        string[] NewServiceLogs() =>
            Rows("select ServiceID, ApplicationID, ServiceOperation from Log.Service where ServiceLogID > @id order by ServiceLogID", _lastLogID)
                .Select(r => string.Join(" ", r)).ToArray();

        static List<object[]> Rows(string sql, int id = 0)
        {
            using (var connection = new SqlConnection(ConfigurationManager.ConnectionStrings["ServiceDbContext"].ConnectionString))
            using (var command = new SqlCommand(sql, connection))
            {
                command.Parameters.AddWithValue("id", id);
                connection.Open();
                using (var reader = command.ExecuteReader())
                {
                    var rows = new List<object[]>();
                    while (reader.Read())
                    {
                        var row = new object[reader.FieldCount];
                        // GetValues copies the current row's columns into the array, and database
                        // nulls arrive as DBNull.Value.
                        reader.GetValues(row);
                        rows.Add(row);
                    }
                    return rows;
                }
            }
        }
    }
}
