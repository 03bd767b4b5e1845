/*
 * Finds, by reflection, the concrete classes of an assembly that derive at any depth from
 * EntityTypeConfiguration<>, the kind of type list that DbContextBase.AddEntityMapTypes takes; the
 * namespace scan filters the assembly scan.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.ModelConfiguration;
using System.Linq;

namespace CYNONOR.Data.EntityFramework
{
    /// <summary>
    /// Finds the EntityTypeConfiguration&lt;&gt; classes (entity maps) beside a given type.
    /// </summary>
    public static class EntityMapper
    {
        public static IEnumerable<Type> ScanAssemblyContaining<T>()
        {
            return typeof(T).Assembly.GetTypes().Where(IsEntityMap).ToList();
        }

        public static IEnumerable<Type> ScanNamespaceContaining<T>()
        {
            // Namespaces are compared exactly, so maps in child namespaces of T's namespace are
            // left out.
            return ScanAssemblyContaining<T>().Where(t => t.Namespace == typeof(T).Namespace).ToList();
        }

        private static bool IsEntityMap(Type type)
        {
            if (type.IsAbstract || type.IsGenericTypeDefinition) return false;
            // The whole base chain is walked, so a map derived from an intermediate subclass of
            // EntityTypeConfiguration<X> still counts.
            for (var baseType = type.BaseType; baseType != null; baseType = baseType.BaseType)
            {
                if (baseType.IsGenericType && baseType.GetGenericTypeDefinition() == typeof(EntityTypeConfiguration<>)) return true;
            }
            return false;
        }
    }
}
