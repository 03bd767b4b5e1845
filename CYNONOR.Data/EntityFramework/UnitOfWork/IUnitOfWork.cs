using System;
using System.Linq;

namespace CYNONOR.Data.EntityFramework.UnitOfWork
{
    public interface IUnitOfWork : IDisposable
    {
        IQueryable<T> Query<T>() where T : class;
        void Add<T>(T Entity) where T : class;
        void SaveChanges();
    }

    public interface IUnitOfWorkFactory
    {
        /// <summary>
        /// Name is the container name of the DbContext to work in, such as "ServiceContext".
        /// </summary>
        IUnitOfWork Create(string Name);
    }
}
