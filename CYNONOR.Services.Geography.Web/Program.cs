using System;
using System.Collections.Generic;
using System.Configuration;
using System.Linq;
using System.ServiceModel;
using System.Threading;
using CYNONOR.Services.Geography.Infrastructure;
using CYNONOR.Services.Geography.Infrastructure.Services;
using CYNONOR.Services.WCF.Container;
using StructureMap;

namespace CYNONOR.Services.Geography.Web
{
    /// <summary>
    /// The start of the service, in place of IIS, the .svc files and Global.asax: builds the
    /// container, sets up the maps and opens one web service host per service, at the base
    /// address that App.config gives under the service's name, until the process is stopped.
    /// </summary>
    public static class Program
    {
        public static void Main()
        {
            Initialize();
            foreach (var host in OpenHosts())
            {
                Console.WriteLine("{0} listening at {1}", host.Description.ServiceType.Name, host.BaseAddresses.Single());
            }
            Thread.Sleep(Timeout.Infinite);
        }

        public static void Initialize()
        {
            ObjectFactory.Initialize(x =>
            {
                x.AddRegistry(new ServicesRegistry());
                x.AddRegistry(new GeographyServicesRegistry());
            });
            AutoMapperBootstrapper.Initialize();
        }

        public static List<ServiceHost> OpenHosts()
        {
            var hosts = new List<ServiceHost>();
            foreach (var serviceType in new[] { typeof(AddressService), typeof(PostalCodeService), typeof(GeographyService) })
            {
                var host = new StructureMapServiceHost(ObjectFactory.Container, serviceType, new Uri(ConfigurationManager.AppSettings[serviceType.Name]));
                host.Open();
                hosts.Add(host);
            }
            return hosts;
        }
    }
}
