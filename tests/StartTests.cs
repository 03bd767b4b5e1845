/*
 * Checks the program's own startup. Program.Initialize must leave a container that can build each
 * service and the command for each request/result pair the services process. The hosts from
 * Program.OpenHosts must answer calls without an app code with 401.
 */
using System;
using System.Collections.Generic;
using System.Net;
using CYNONOR.Services.Core.Commands;
using CYNONOR.Services.Geography.Core.Model;
using CYNONOR.Services.Geography.Infrastructure.Services;
using CYNONOR.Services.Geography.Web;
using StructureMap;
using Xunit;

namespace Geography.Tests
{
    public class StartTests
    {
        [Fact]
        public void The_start_container_resolves_each_service_and_the_command_of_each_pair_the_services_process()
        {
            // Initialize fills the global ObjectFactory container that the assertions below
            // resolve from.
            Program.Initialize();

            Assert.NotNull(ObjectFactory.GetInstance<AddressService>());
            Assert.NotNull(ObjectFactory.GetInstance<PostalCodeService>());
            Assert.NotNull(ObjectFactory.GetInstance<GeographyService>());
            // Each entry is the ICommand type for one request/result pair; any pair with no
            // registered command fails the assertion.
            foreach (var pair in new[]
            {
                typeof(ICommand<AddressRequest, AddressResult>), typeof(ICommand<StreetDataRequest, StreetDataResult>),
                typeof(ICommand<GeocodeRequest, GeocodeResult>), typeof(ICommand<Address, ParsedAddress>),
                typeof(ICommand<ExpirationDateRequest, DateTime?>), typeof(ICommand<PostalCodeRequest, CityStateResult>),
                typeof(ICommand<PostalCodeInfoRequest, PostalCodeResult[]>), typeof(ICommand<PostalCodeValidateRequest, PostalCodeValidateResult>)
            })
            {
                Assert.NotNull(ObjectFactory.GetInstance(pair));
            }
        }

        [Fact]
        public void The_started_services_answer_a_call_without_an_app_code_with_401()
        {
            Program.Initialize();
            // The hosts listen on loopback port 8091, which is where the paths below are sent.
            var hosts = Program.OpenHosts();
            try
            {
                foreach (var path in new[] { "AddressService.svc/expirations/3", "PostalCodeService.svc/US/postalcodes/62701/state/city", "GeographyService.svc/US/states" })
                {
                    // No AppCode header is set, so each service must refuse the call; WebClient
                    // reports that as a WebException.
                    var ex = Assert.Throws<WebException>(() => new WebClient().DownloadString("http://127.0.0.1:8091/" + path));
                    Assert.Equal(HttpStatusCode.Unauthorized, ((HttpWebResponse)ex.Response).StatusCode);
                }
            }
            finally
            {
                // Closing in finally frees port 8091 even when an assertion fails, so later tests
                // can open hosts on it.
                hosts.ForEach(h => h.Close());
            }
        }
    }
}
