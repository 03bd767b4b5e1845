/*
 * Registers the AutoMapper maps, on the static Mapper, that convert between the address validation
 * library's types and the geography service's model types. Initialize has to run before any MapTo
 * or Mapper.Map call that relies on these maps. Most maps go from the library to the model. The
 * last one goes the other way, turning a request Address into the ParsedAddress that validators
 * take.
 */
using AutoMapper;
using CYNONOR.Services.Geography.Core.Model;
using CYNONOR.AddressValidation.Base;

namespace CYNONOR.Services.Geography.Infrastructure
{
    public static class AutoMapperBootstrapper
    {
        public static void Initialize()
        {
            // Create mapping profiles
            Mapper.CreateMap<CYNONOR.AddressValidation.Base.StreetRange, CYNONOR.Services.Geography.Core.Model.StreetRange>();
            // LatLongSource is stored as a char in the model. The command later compares it with
            // 'R' and rewrites it to 'A'.
            Mapper.CreateMap<LatLong, GeocodeResult>()
                .ForMember(m => m.LatLongSource, l => l.MapFrom(ll => (char)ll.LatLongSource));
            Mapper.CreateMap<CYNONOR.AddressValidation.Base.ParsedAddress, CYNONOR.Services.Geography.Core.Model.ParsedAddress>();
            Mapper.CreateMap<CYNONOR.AddressValidation.ZipCode, PostalCodeResult>();
            // ResultType and ResultProvider become ints and DPVResult becomes a char. FindResult
            // matches providers against these int values.
            Mapper.CreateMap<CYNONOR.AddressValidation.Base.AddressProcessResult, CYNONOR.Services.Geography.Core.Model.AddressProcessResult>()
                .ForMember(x => x.ResultType, m => m.MapFrom(r => (int)r.ResultType))
                .ForMember(x => x.ResultProvider, m => m.MapFrom(r => (int)r.ResultProvider))
                .ForMember(x => x.DPVResult, m => m.MapFrom(r => (char)r.DPVResult));
            Mapper.CreateMap<CYNONOR.AddressValidation.Base.AddressCleansed, CYNONOR.Services.Geography.Core.Model.AddressCleansed>();
            // This is the reverse direction, from model to library, and it feeds the validator's
            // input.
            Mapper.CreateMap<CYNONOR.Services.Geography.Core.Model.Address, CYNONOR.AddressValidation.Base.ParsedAddress>();
        }
    }
}
