/*
 * Adds MapTo to every object, delegating to the static AutoMapper maps that
 * AutoMapperBootstrapper.Initialize registers.
 */
using System;
using AutoMapper;

namespace CYNONOR.Services.Geography.Infrastructure
{
    public static class ExtensionMethods
    {
        public static TTarget MapTo<TTarget>(this Object Source)
        {
            return Mapper.Map<TTarget>(Source);
        }
    }
}
