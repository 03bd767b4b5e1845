using System;
using System.Collections.Generic;
using System.Data.Entity;

namespace CYNONOR.Data.EntityFramework
{
    /// <summary>
    /// A context built from a connection string whose model holds every entity map registered
    /// through AddEntityMapTypes; maps must be registered before the first context is built.
    /// </summary>
    public abstract class DbContextBase : DbContext
    {
        private static readonly List<Type> _entityMapTypes = new List<Type>();

        protected DbContextBase(string ConnectionString) : base(ConnectionString) { }

        public static void AddEntityMapTypes(IEnumerable<Type> EntityMapTypes)
        {
            lock (_entityMapTypes)
            {
                foreach (var type in EntityMapTypes)
                {
                    if (!_entityMapTypes.Contains(type)) _entityMapTypes.Add(type);
                }
            }
        }

        protected override void OnModelCreating(DbModelBuilder modelBuilder)
        {
            lock (_entityMapTypes)
            {
                foreach (var type in _entityMapTypes)
                {
                    modelBuilder.Configurations.Add((dynamic)Activator.CreateInstance(type));
                }
            }
        }
    }
}
