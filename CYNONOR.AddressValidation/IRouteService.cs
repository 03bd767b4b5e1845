/*
 * Computes a route for the given route request.
 */
namespace CYNONOR.AddressValidation
{
	public interface IRouteService
	{
		RouteResult CalculateRoute(RouteRequest Request);
	}
}
