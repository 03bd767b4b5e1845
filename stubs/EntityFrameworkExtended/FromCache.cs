// Stand-in for EntityFramework.Extended's query result cache (not served here): CachePolicy and
// IQueryable<T>.FromCache, which keep a query's results, keyed by the query, for a duration.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Linq.Expressions;
using System.Runtime.Caching;
using EntityFramework.Caching;

namespace EntityFramework.Caching
{
    public class CachePolicy
    {
        public TimeSpan Duration { get; private set; }

        public static CachePolicy WithDurationExpiration(TimeSpan duration) => new CachePolicy { Duration = duration };
    }
}

namespace EntityFramework.Extensions
{
    public static class CacheExtensions
    {
        /// <summary>
        /// The query's results, from the cache while they are younger than the policy's duration.
        /// </summary>
        public static IEnumerable<T> FromCache<T>(this IQueryable<T> query, CachePolicy cachePolicy)
        {
            var key = "FromCache:" + typeof(T).FullName + ":" + new CapturedValues().Visit(query.Expression);
            if (MemoryCache.Default.Get(key) is List<T> cached) return cached;
            var results = query.ToList();
            MemoryCache.Default.Set(key, results, DateTimeOffset.Now.Add(cachePolicy.Duration));
            return results;
        }

        /// <summary>Writes the values of captured variables into the expression, so that they are part of the key.</summary>
        class CapturedValues : ExpressionVisitor
        {
            protected override Expression VisitMember(MemberExpression node)
            {
                if (node.Expression is ConstantExpression)
                    return Expression.Constant(Expression.Lambda(node).Compile().DynamicInvoke(), node.Type);
                return base.VisitMember(node);
            }
        }
    }
}
