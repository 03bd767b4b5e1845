/*
 * Splits a US address into parts: the incoming Address is mapped into the provider's own
 * ParsedAddress type, parsed, and the output is mapped back into the service-model ParsedAddress.
 */
using CYNONOR.AddressValidation.Base;
using CYNONOR.AddressValidation.Adapters;
using CYNONOR.Services.Core.Commands;
using CYNONOR.Services.Geography.Core.Model;

namespace CYNONOR.Services.Geography.Infrastructure.Commands
{
    public class ParseAddressCommand : ICommand<Address, Core.Model.ParsedAddress>
    {
        public bool CanExecute(Address Address)
        {
            return Address.CountryCode == "US";
        }

        public Core.Model.ParsedAddress Execute(Address Address)
        {
            Core.Model.ParsedAddress result = new Core.Model.ParsedAddress();

            using (var provider = new MelissaAddressParse())
            {
                // Both imported namespaces supply a type named ParsedAddress, so each use is
                // qualified to keep the provider's type and the returned model apart.
                AddressValidation.Base.ParsedAddress source = AutoMapper.Mapper.Map<AddressValidation.Base.ParsedAddress>(Address);
               AutoMapper.Mapper.Map(provider.ParseAddress(source), result);
            }

            return result;
        }
    }
}
