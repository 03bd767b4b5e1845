/*
 * Looks up the city and state for a ZIP code.
 */
namespace CYNONOR.AddressValidation
{
	public interface ICityStateRepository
	{
		CityState CityStateGet(string ZipCode);
	}
}
