/*
 * Validates and geocodes US addresses through the MapPoint find service and caches each answer for
 * five minutes in a cache shared by all instances. Validate and Geocode both go through
 * ValidateAndGeocode, which builds a lower-cased cache key and either returns a copy of the cached
 * result or calls AddressFind. AddressFind skips post-office-box lines, calls MapPointAddressFind,
 * and reads the match score, code and method from the first result. Only a strong street-level
 * match fills in the address and coordinates. The list methods drop addresses whose country is not
 * "US" or "USA" instead of returning a result for them.
 */
using System;
using System.Collections.Generic;
using System.Text.RegularExpressions;
using CYNONOR.AddressValidation.Base;
using CYNONOR.Data.Caching;

namespace CYNONOR.AddressValidation.Adapters
{
	internal class MapPointWebServiceAdapter : IAddressValidator, IDisposable, IAddressGeocoder
	{
		/// <summary>
		/// Static, so results cached by one adapter instance are served to every other instance in
		/// the process.
		/// </summary>
		private static ICacheService _cacheService = new InMemoryCacheService();
		private bool _disposed;

		public DateTime? GetExpirationDate()
		{
			return null;
		}

		/// <summary>
		/// Accepts only the exact codes "US" and "USA"; the comparison is case-sensitive, so "us"
		/// is rejected.
		/// </summary>
		public bool CanValidate(IAddress Address)
		{
			if (Address.CountryCode == "US" | Address.CountryCode == "USA")
				return true;
			else
				return false;
		}

		public AddressProcessResult Validate(IAddress Address)
		{
			return ValidateAndGeocode(Address, ResultType.AddressValidation);
		}

		/// <summary>
		/// The returned list can be shorter than the input, because addresses that fail CanValidate
		/// are skipped without a placeholder.
		/// </summary>
		public List<AddressProcessResult> ValidateList(List<IAddress> AddressList)
		{
			var returnResult = new List<AddressProcessResult>();

			foreach (IAddress thisAddress in AddressList)
			{
				if (CanValidate(thisAddress))
				{
					returnResult.Add(Validate(thisAddress));
				}
			}

			return returnResult;
		}

		public bool CanGeocode(IAddress Address)
		{
			if (Address.CountryCode == "US" | Address.CountryCode == "USA")
				return true;
			else
				return false;
		}

		public AddressProcessResult Geocode(IAddress Address)
		{
			return ValidateAndGeocode(Address, ResultType.AddressGeocode);
		}

		public List<AddressProcessResult> GeocodeList(List<IAddress> AddressList)
		{
			var returnResult = new List<AddressProcessResult>();

			foreach (IAddress thisAddress in AddressList)
			{
				if (CanGeocode(thisAddress))
				{
					returnResult.Add(Geocode(thisAddress));
				}
			}

			return returnResult;
		}

		private AddressProcessResult ValidateAndGeocode(IAddress Address, ResultType ResultType)
		{
			// The parts are joined with a separator, so different splits of the same text keep
			// keys of their own; validate and geocode calls keep an entry each.
			var cachedKey = string.Join("|", "MapPoint", ResultType, Address.StreetAddress, Address.City, Address.StateProvince, Address.PostalCode, Address.PostalCodeExtended, Address.CountryCode);
			// Lower-casing lets "Main St" and "MAIN ST" share one entry; string.Join writes null
			// parts as empty, so a null and an empty field also share one.
			cachedKey = cachedKey.ToLower();
			var cachedResult = _cacheService.Get<AddressProcessResult>(cachedKey);
			AddressProcessResult addressResult = null;
			if (cachedResult == null)
			{
				// The nulls are replaced after the key is built and write back into the caller's
				// address; AddressFind trims StreetAddress, so it must not be null.
				Address.StreetAddress = Address.StreetAddress ?? string.Empty;
				Address.PostalCode = Address.PostalCode ?? string.Empty;
				addressResult = AddressFind(Address, ResultType);
				// The result is cached whether or not it was a match, so a failed lookup is
				// repeated only after five minutes; an exception from the service leaves nothing
				// cached.
				_cacheService.Add(cachedKey, addressResult, new TimeSpan(0, 5, 0));
			}
			else
			{
				// A serializer round trip gives the caller its own copy, so changes to the
				// returned result do not alter the cached entry.
				addressResult = CopyResult(cachedResult);
				addressResult.ResultType = ResultType;
			}

			return addressResult;
		}

		private AddressProcessResult CopyResult(AddressProcessResult Result)
		{
			using (System.IO.MemoryStream ms = new System.IO.MemoryStream())
			{
				var serializer = new System.Runtime.Serialization.DataContractSerializer(typeof(AddressProcessResult));
				serializer.WriteObject(ms, Result);
				ms.Position = 0L;
				return (AddressProcessResult)serializer.ReadObject(ms);
			}
		}

		private AddressProcessResult AddressFind(IAddress Address, ResultType AddressResultType)
		{
			double TopScore = 0d;
			int MatchCode = -1;
			int MatchedMethod = -1;
			bool isMatched = false;
			var Results = new MapPointWS.FindResults();
			MapPointWS.Location Location;
			var PostalCodeBase = string.Empty;
			var PostalCodePlus4 = string.Empty;
			// Matches a street line starting with "Box " or with "PO"/"P.O." followed by spaces or
			// a b, such as "P.O. Box 12" or "PO Box 5".
			var poBoxRegEx = new Regex(@"^(Box\s+)|^(P\.?\s*O\.?[\sbB]+)", RegexOptions.IgnoreCase);
			var result = new AddressProcessResult();

			result.ResultType = AddressResultType;
			result.ResultProvider = ResultProvider.MapPointWebService;

			if (!poBoxRegEx.IsMatch(Address.StreetAddress.Trim()))
			{
				Results = MapPointAddressFind(Address);
				if (Results.NumberFound > 0)
				{
					TopScore = Results.TopScore;

					// Only the first result's properties are read; MatchCode and MatchedMethod
					// stay -1 when that result lacks them.
					foreach (var Prop in Results.Results[0].BestViewableLocation.Entity.Properties)
					{
						if (Prop.Name == "MatchCode")
						{
							MatchCode = Convert.ToInt32(Prop.Value);
						}

						if (Prop.Name == "MatchedMethod")
						{
							MatchedMethod = Convert.ToInt32(Prop.Value);
						}
					}
				}

				// A result is accepted only when all three hold: a score above 0.85, a match code
				// of 0, and a street-address or reverse-geocoded method.
				if ((TopScore > 0.85 & MatchCode == 0))
				{
					if ((MatchedMethod == Convert.ToInt32(MatchMethod.Address)) | (MatchedMethod == Convert.ToInt32(MatchMethod.ReverseGeocodedAddress)))
					{
						Location = Results.Results[0].BestViewableLocation;
						if (AddressResultType == ResultType.AddressValidation)
						{
							PostalCodeBase = Location.Address.PostalCode;
							// Splits a ZIP+4 such as "98052-6399" into "98052" and "6399"; a
							// hyphen at position 0 or no hyphen leaves the whole value in
							// PostalCodeBase.
							if (PostalCodeBase.IndexOf("-") > 0)
							{
								PostalCodePlus4 = PostalCodeBase.Substring(PostalCodeBase.IndexOf("-") + 1);
								PostalCodeBase = PostalCodeBase.Substring(0, PostalCodeBase.IndexOf("-"));
							}

							// Only validation requests copy the standardized address; geocode
							// requests get coordinates alone.
							result.Address.StreetAddress = Location.Address.AddressLine;
							result.Address.City = Location.Address.PrimaryCity;
							result.Address.StateProvince = Location.Address.Subdivision;
							result.Address.PostalCode = PostalCodeBase;
							result.Address.PostalCodeExtended = PostalCodePlus4;
							result.Address.CountryCode = Address.CountryCode;
						}

						result.LatLong.Latitude = Convert.ToDecimal(Location.LatLong.Latitude);
						result.LatLong.Longitude = Convert.ToDecimal(Location.LatLong.Longitude);
						if (MatchedMethod == Convert.ToInt32(MatchMethod.ReverseGeocodedAddress))
						{
							result.LatLong.LatLongSource = LatLongSource.Rooftop;
						}
						else
						{
							result.LatLong.LatLongSource = LatLongSource.Address;
						}

						result.IsValid = true;
						result.Address.IsValid = true;
						isMatched = true;
					}
				}

				// For a rejected match the address fields are left unset and the coordinates are
				// zeroed.
				if (!isMatched)
				{
					result.Address.PostalCodeExtended = "";
					result.LatLong.Latitude = 0m;
					result.LatLong.Longitude = 0m;
					result.IsValid = false;
				}
			}
			else
			{
				result.Address.PostalCodeExtended = "";
				result.LatLong.Latitude = 0m;
				result.LatLong.Longitude = 0m;
				result.IsValid = false;
			}

			result.TopScore = TopScore;
			result.ResultCode = MatchCode.ToString();
			result.MethodCode = MatchedMethod.ToString();

			return result;
		}

		private MapPointWS.FindResults MapPointAddressFind(IAddress Address)
		{
			var Results = new MapPointWS.FindResults();
			MapPointWS.FindServiceSoap MapPoint = null;
			MapPointWS.Address AddressInput;
			MapPointWS.FindAddressSpecification FindAddressSpec;
			string UserName = AddressValidationConfig.GetSetting("MapPointUserName");
			string Password = AddressValidationConfig.GetSetting("MapPointPassword");

			try
			{
				MapPoint = new MapPointWS.FindServiceSoap();
				MapPoint.Credentials = new System.Net.NetworkCredential(UserName, Password);
				MapPoint.PreAuthenticate = true;

				AddressInput = new MapPointWS.Address();
				AddressInput.AddressLine = Address.StreetAddress;
				AddressInput.PrimaryCity = Address.City;
				AddressInput.Subdivision = Address.StateProvince;
				AddressInput.PostalCode = Address.PostalCode;
				AddressInput.CountryRegion = Address.CountryCode;
				FindAddressSpec = new MapPointWS.FindAddressSpecification();
				FindAddressSpec.InputAddress = AddressInput;
				FindAddressSpec.Options = new MapPointWS.FindOptions();
				// Asks for coordinates, the entity with its properties, the address, the match
				// details and the rooftop location, which AddressFind reads.
				FindAddressSpec.Options.ResultMask = MapPointWS.FindResultMask.LatLongFlag | MapPointWS.FindResultMask.EntityFlag | MapPointWS.FindResultMask.AddressFlag | MapPointWS.FindResultMask.MatchDetailsFlag | MapPointWS.FindResultMask.RooftopFlag;

				// "US" and "USA", the codes that pass CanValidate, select the North America data source.
				if (Address.CountryCode == "US" | Address.CountryCode == "USA")
					FindAddressSpec.DataSourceName = "MapPoint.NA";

				// When nothing matches, NumberFound is 0 and AddressFind treats the address as
				// unmatched.
				Results = MapPoint.FindAddress(FindAddressSpec);
				MapPoint.Dispose();
			}
			catch (Exception ex)
			{
				MapPoint?.Dispose();
				// Every failure, including credential or network errors, reaches the caller as an
				// ApplicationException that carries the full original exception text.
				throw new ApplicationException("Error validating address with MapPoint Web Service: " + ex.ToString(), ex);
			}

			return Results;
		}

		protected virtual void Dispose(bool DisposeManagedResources)
		{
			if (!_disposed)
			{
				_disposed = true;
			}
		}

		public void Dispose()
		{
			Dispose(true);
			GC.SuppressFinalize(this);
		}

		~MapPointWebServiceAdapter()
		{
			Dispose(false);
		}
	}
}
