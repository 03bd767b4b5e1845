/*
 * Wraps another validator and forwards each call. Every validation result is written to the
 * address CSV log before it is returned, while the expiration date, CanValidate and Dispose pass
 * straight through.
 */
using System;
using System.Collections.Generic;
using CYNONOR.AddressValidation.Base;

namespace CYNONOR.AddressValidation.Logging
{
	public class LoggingAddressValidator : IAddressValidator
	{
		private readonly AddressLogger _logger;
		private readonly IAddressValidator _validator;

		public DateTime? GetExpirationDate()
		{
			return _validator.GetExpirationDate();
		}

		public bool CanValidate(IAddress Address)
		{
			return _validator.CanValidate( Address );
		}

		public AddressProcessResult Validate( IAddress Address )
		{
			var result = _validator.Validate( Address );

			_logger.Log( result );

			return result;
		}

		public List<AddressProcessResult> ValidateList( List<IAddress> AddressList )
		{
			var results = _validator.ValidateList( AddressList );

			// Rows are written only after the whole list returns, one per result, so a batch that
			// throws logs nothing.
			results.ForEach( r =>
			{
				_logger.Log( r );
			} );
			return results;
		}

		public void Dispose()
		{
			_validator.Dispose();
		}

		public LoggingAddressValidator( IAddressValidator Validator )
		{
			_validator = Validator;

			_logger = new AddressLogger();
		}
	}
}
