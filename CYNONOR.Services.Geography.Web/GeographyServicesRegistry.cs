/*
 * Wires the geography web service into StructureMap: binds the client environment and Elmah
 * logging, registers entity maps from two model namespaces with the shared context base, and
 * supplies a named context built from configuration.
 */
using CYNONOR.Data.EntityFramework;
using CYNONOR.Logging;
using CYNONOR.Logging.Elmah;
using CYNONOR.Services.Geography.Infrastructure.Commands;
using CYNONOR.Services.Geography.Infrastructure.Model.Geography;
using CYNONOR.Web;
using StructureMap.Graph;

namespace CYNONOR.Services.Geography.Web
{
    public class GeographyServicesRegistry : StructureMap.Configuration.DSL.Registry
    {
        public GeographyServicesRegistry()
        {
            For<IClientEnvironment>().Use<ServiceClientEnvironment>();
            For<ILoggingService>().Use<ElmahLoggingService>();

            // Register Model Classes
            DbContextBase.AddEntityMapTypes(EntityMapper.ScanNamespaceContaining<CYNONOR.Services.Geography.Infrastructure.Model.AddressServiceLogMap>());
            DbContextBase.AddEntityMapTypes(EntityMapper.ScanNamespaceContaining<StateProvinceMap>());

            // Read once while the registry is built; if the "Geography.Connection" entry is
            // absent, the indexer returns null and this line throws.
            var geoConnString = System.Configuration.ConfigurationManager.ConnectionStrings["Geography.Connection"].ConnectionString;
            // The lambda runs on resolution, so each context is created only when requested.
            For<System.Data.Entity.DbContext>().Use(() => new CYNONOR.Services.Geography.Infrastructure.Model.GeographyDbContext(geoConnString)).Named("GeographyContext");
            
            Scan(x =>
            {
                x.AssemblyContainingType<IElmahErrorSignaler>(); // CYNONOR.Logging.Elmah
                x.AssemblyContainingType<AddressValidateAndGeocodeCommand>(); // CYNONOR.Services.Geography.Infrastructure
                // Each concrete type in the scanned assemblies that closes ICommand<,> is
                // registered against that closed interface.
                x.ConnectImplementationsToTypesClosing(typeof(CYNONOR.Services.Core.Commands.ICommand<,>));
                // Binds an interface IName to class Name when both live in the scanned assemblies.
                x.WithDefaultConventions();
            });
        }
    }
}
