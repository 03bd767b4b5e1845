/*
 * Configures a StructureMap registry that wires up data access and command handling: entity maps,
 * a named DbContext, a unit-of-work factory and a command processor, then scans two assemblies for
 * command implementations and conventionally named types.
 */
using System.Data.Entity;
using CYNONOR.Data.EntityFramework;
using CYNONOR.Data.EntityFramework.UnitOfWork;
using CYNONOR.Services.Core.Commands;
using CYNONOR.Services.Core.Model;
using CYNONOR.Services.WCF.Commands;
using StructureMap.Configuration.DSL;

namespace CYNONOR.Services.WCF.Container
{
    public class ServicesRegistry : Registry
    {
        public ServicesRegistry()
        {
            DbContextBase.AddEntityMapTypes(EntityMapper.ScanAssemblyContaining<ServiceLogMap>());

            // The string is read once, when the registry is built; if the "ServiceDbContext" entry
            // is missing, the indexer returns null and this line throws.
            var serviceConnString = System.Configuration.ConfigurationManager.ConnectionStrings["ServiceDbContext"].ConnectionString;

            For<DbContext>().Use(() => new ServiceDbContext(serviceConnString)).Named("ServiceContext");
            For<IUnitOfWorkFactory>().Use<EFUnitOfWorkFactory>();

            For<ICommandProcessor>().Use<CommandProcessor>();

            Scan(x =>
                {
                    x.AssemblyContainingType<ICommandProcessor>();
                    x.AssemblyContainingType<CommandProcessor>();
                    // Each concrete class that implements a closed ICommand<,> is registered
                    // against that closed interface.
                    x.ConnectImplementationsToTypesClosing(typeof (ICommand<,>));
                    x.WithDefaultConventions();
                });
        }
    }
}
