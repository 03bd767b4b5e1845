/*
 * Fetches a URL with an HTTP GET and returns the response text.
 */
namespace CYNONOR.AddressValidation
{
	public interface IHttpService
	{
		string HttpGet(string url);
	}
}
