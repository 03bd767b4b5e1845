/*
 * Wraps another geocoder and passes each call through. Every returned result is appended to the
 * address CSV log before being handed back, and Dispose disposes the wrapped geocoder.
 */
using System.Collections.Generic;
using CYNONOR.AddressValidation.Base;

namespace CYNONOR.AddressValidation.Logging
{
	public class LoggingAddressGeocoder : IAddressGeocoder
	{
		private readonly AddressLogger _logger;
		private readonly IAddressGeocoder _geocoder;

		public bool CanGeocode( IAddress Address )
		{
			return _geocoder.CanGeocode( Address );
		}

		public AddressProcessResult Geocode( IAddress Address )
		{
			var result = _geocoder.Geocode( Address );

			// Logging follows geocoding, so a call that throws writes no row.
			_logger.Log( result );

			return result;
		}

		public List<AddressProcessResult> GeocodeList( List<IAddress> AddressList )
		{
			var results = _geocoder.GeocodeList( AddressList );

			results.ForEach( r =>
			{
				_logger.Log( r );
			} );
			return results;
		}

		public void Dispose()
		{
			_geocoder.Dispose();
		}

		public LoggingAddressGeocoder( IAddressGeocoder Geocoder )
		{
			_geocoder = Geocoder;

			_logger = new AddressLogger();
		}
	}
}
