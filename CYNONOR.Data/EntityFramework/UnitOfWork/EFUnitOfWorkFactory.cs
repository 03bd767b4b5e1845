/*
 * Wraps a DbContext, resolved by name from the StructureMap container on each Create call, in a
 * unit of work that queries and adds through the context's sets, saves through the context and
 * disposes it when the unit of work itself is disposed.
 */
using System.Data.Entity;
using System.Linq;
using StructureMap;

namespace CYNONOR.Data.EntityFramework.UnitOfWork
{
    /// <summary>
    /// Gives a unit of work over a new instance of the container's DbContext of the given name.
    /// </summary>
    public class EFUnitOfWorkFactory : IUnitOfWorkFactory
    {
        private readonly IContainer _container;

        public EFUnitOfWorkFactory(IContainer Container)
        {
            _container = Container;
        }

        public IUnitOfWork Create(string Name)
        {
            return new EFUnitOfWork(_container.GetInstance<DbContext>(Name));
        }
    }

    public class EFUnitOfWork : IUnitOfWork
    {
        private readonly DbContext _context;

        public EFUnitOfWork(DbContext Context)
        {
            _context = Context;
        }

        public IQueryable<T> Query<T>() where T : class
        {
            return _context.Set<T>();
        }

        public void Add<T>(T Entity) where T : class
        {
            // The entity is only tracked here; nothing reaches the database until SaveChanges.
            _context.Set<T>().Add(Entity);
        }

        public void SaveChanges()
        {
            _context.SaveChanges();
        }

        public void Dispose()
        {
            _context.Dispose();
        }
    }
}
