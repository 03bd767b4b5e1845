/*
 * Validates and geocodes US addresses with a ZIPFOURce encoding engine that stays open for the
 * adapter's lifetime. Initialize creates and configures the engine on first use, and on every call
 * it clears the encoder and reapplies three options. Validate and Geocode each call Initialize,
 * then Encode loads the address into the input fields and runs the engine, and the outputs are
 * read back from the same encoder object. Calls on one instance share that encoder's input and
 * output state without any locking. Dispose closes the engine once, while the finalizer leaves it
 * alone.
 */
using System;
using System.Collections.Generic;
using Base = CYNONOR.AddressValidation.Base;
using ZIPFOURce = Fentaro.ZIPFOURce;

namespace CYNONOR.AddressValidation.Adapters
{
	public class FENTAROAdapter : Base.IAddressValidator, Base.IAddressGeocoder
	{
		private bool _disposed = false;
		/// <summary>
		/// Engine handle opened in Initialize and closed in Dispose; the encoder field wraps it.
		/// </summary>
		private ZIPFOURce.ZIPFOURce _zipFource;
		private ZIPFOURce.ZIPFOURce.TEncoderInformation _encoderInfo;
		private ZIPFOURce.ZIPFOURceEncode.TEncodingOptions _encodingOptions;
		private ZIPFOURce.ZIPFOURceEncode _zipFourceEncode;

		/// <summary>
		/// The null check on the encoder makes setup run once. An exception thrown before the
		/// encoder is assigned leaves it null, so the next call starts setup again with a new
		/// engine.
		/// </summary>
		private void Initialize()
		{
			if (_zipFourceEncode == null)
			{
				try
				{
					_encoderInfo = new ZIPFOURce.ZIPFOURce.TEncoderInformation(true);
					_zipFource = new ZIPFOURce.ZIPFOURce();
					_zipFource.Open(_encoderInfo);
					_zipFourceEncode = new ZIPFOURce.ZIPFOURceEncode(_zipFource);

					_encodingOptions = new ZIPFOURce.ZIPFOURceEncode.TEncodingOptions();
					_encodingOptions.FirmAsIs = true;
					_encodingOptions.ReturnCase = ZIPFOURce.ZIPFOURceEncode.ECase.Mixed;
					// Validate and Geocode test for this hyphen in the output ZIP to decide that a
					// ZIP+4 was assigned.
					_encodingOptions.HyphenateZIPCode = true;
					_encodingOptions.StandardizeCity = true;
					_encodingOptions.StandardizeDeliveryAddress = true;
					_encodingOptions.SwapAddressLines = true;
					_encodingOptions.ExtendedMatching = true;
					_encodingOptions.GeoCodeAddress = true;
					_encodingOptions.ReturnZIP5GeoCodes = true;
					_encodingOptions.RDILookup = true;
					_zipFourceEncode.EncodingOptions = _encodingOptions;

				}
				catch (Exception er)
				{
					throw new ApplicationException("Error initializing FENTARO object: " + er.ToString(), er);
				}
			}

			// Runs on every call, not just the first, so each address starts from a cleared
			// encoder.
			OptionsSet();

		}

		public DateTime? GetExpirationDate()
		{
			Initialize();

			var infoDPV = _zipFource.DPVDaysRemaining;
			var infoAPI = _zipFource.DaysRemainingAPI;
			var infoRACR = _zipFource.DaysRemaining;

			// The smallest of the three countdowns wins: 30, 12 and 90 days remaining give today
			// plus 12 days.
			var days = Math.Min(Math.Min(infoDPV, infoAPI), infoRACR);

			return DateTime.Now.Date.AddDays(days);
		}

		private void OptionsSet()
		{
			_zipFourceEncode.Clear();
			_zipFourceEncode.OptionUseSecondaryAddress = true;
			_zipFourceEncode.OptionReturnCounty = true;
			_zipFourceEncode.OptionReturnParsedAddressInformation = true;
		}

		public bool CanValidate(Base.IAddress Address)
		{
			// Exact, case-sensitive match on US or USA; a null or lower-case country code is
			// refused.
			return (Address.CountryCode == "US" || Address.CountryCode == "USA");
		}

		public Base.AddressProcessResult Validate(Base.IAddress Address)
		{
			Base.AddressProcessResult result = new Base.AddressProcessResult();
			result.ResultProvider = Base.ResultProvider.FENTARO;
			result.ResultType = Base.ResultType.AddressValidation;

			Initialize();

			try
			{
				Encode(Address);

				// Success needs a hyphen after position 0 in the output ZIP and a DPV value other
				// than N. An empty DPV passes this test.
				if (_zipFourceEncode.OutZIPCode.IndexOf("-") > 0 && _zipFourceEncode.DPV != "N")
				{
					result.IsValid = true;
					result.Address.IsValid = true;
					// The secondary line, such as a unit, is appended after a space, and Trim
					// drops the trailing space when that line is empty.
					result.Address.StreetAddress = (_zipFourceEncode.OutAddressLine1 + " " + _zipFourceEncode.OutSecondaryAddressLine).Trim();
					result.Address.StreetNumber = _zipFourceEncode.ParsedPrimaryNumber;
					result.Address.StreetPreDir = _zipFourceEncode.ParsedPreDirectional;
					result.Address.StreetName = _zipFourceEncode.ParsedStreetName;
					result.Address.StreetSuffix = _zipFourceEncode.ParsedSuffix;
					result.Address.StreetPostDir = _zipFourceEncode.ParsedPostDirectional;
					result.Address.UnitType = _zipFourceEncode.ParsedUnitDesignator;
					result.Address.UnitNumber = _zipFourceEncode.ParsedUnitNumber;
					result.Address.City = _zipFourceEncode.OutCity;
					result.Address.StateProvince = _zipFourceEncode.OutState;
					result.Address.PostalCode = _zipFourceEncode.OutZIPCode.Substring(0, 5);
					// For '12345-6789' the length is 10 and the hyphen is at 5, so Substring(6, 4)
					// gives '6789'.
					if (_zipFourceEncode.OutZIPCode.Length > 6)
					{
						result.Address.PostalCodeExtended = _zipFourceEncode.OutZIPCode.Substring(_zipFourceEncode.OutZIPCode.IndexOf("-") + 1, 4);
					}
					result.Address.DeliveryPoint = _zipFourceEncode.DeliveryPoint;
					result.Address.CheckDigit = _zipFourceEncode.CheckDigit;
					result.Address.CountryCode = Address.CountryCode;
					result.Address.AddressType = _zipFourceEncode.RecordType;
					result.Address.CarrierRoute = _zipFourceEncode.CarrierRoute;
					result.Address.CountyFIPS = _zipFourceEncode.FIPSCountyCode;
					result.Address.FootNote = _zipFourceEncode.Footnotes;
					result.Address.IsCMRA = _zipFourceEncode.DPVCMRA == "Y";
				}
				else
				{
					result.IsValid = false;
				}

			}
			catch (Exception er)
			{
				throw new ApplicationException("Error validating address with FENTARO: " + er.ToString(), er);
			}

			// These run after the try, so they are filled for both valid and invalid outcomes; an
			// exception inside the try has already left the method.
			result.ResultCode = ((int)_zipFourceEncode.ReturnCode).ToString();
			result.DPVFootnotes = _zipFourceEncode.DPVFootnotes;

			// A one-character DPV code is cast by its character value, so 'Y' becomes
			// (DPVResult)89 whether or not a member has that value. A DPV of any other length maps
			// to None.
			if (_zipFourceEncode.DPV.Length == 1)
			{
				char c = Convert.ToChar(_zipFourceEncode.DPV);
				result.DPVResult = (Base.DPVResult)c;
			}
			else
			{
				result.DPVResult = Base.DPVResult.None;
			}

			result.ResultProviderVersion = string.Format("Version: {0}", _zipFource.ZIPFOURceVersion.Trim());

			return result;
		}

		/// <summary>
		/// Addresses that CanValidate refuses are dropped rather than reported, so the result list
		/// may be shorter than the input and its positions need not match.
		/// </summary>
		public List<Base.AddressProcessResult> ValidateList(List<Base.IAddress> AddressList)
		{
			List<Base.AddressProcessResult> results = new List<Base.AddressProcessResult>();
			foreach (Base.IAddress addr in AddressList)
			{
				if (CanValidate(addr))
				{
					results.Add(Validate(addr));
				}
			}
			return results;
		}

		private void Encode(Base.IAddress Address)
		{
			// Every input field is written, with the unused ones set to empty, so no input from
			// the previous address carries over. Null city, state and ZIP become empty strings,
			// while the street is passed as given.
			_zipFourceEncode.InFirm = "";
			_zipFourceEncode.InSecondaryAddressLine = "";
			_zipFourceEncode.InAddressLine1 = Address.StreetAddress;
			_zipFourceEncode.InAddressLine3 = "";
			_zipFourceEncode.InUrbanization = "";
			_zipFourceEncode.InCity = Address.City ?? string.Empty;
			_zipFourceEncode.InState = Address.StateProvince ?? string.Empty;
			_zipFourceEncode.InZIPCode = Address.PostalCode ?? string.Empty;
			_zipFourceEncode.Encode();
		}

		public bool CanGeocode(Base.IAddress Address)
		{
			return (Address.CountryCode == "US" || Address.CountryCode == "USA");
		}

		public Base.AddressProcessResult Geocode(Base.IAddress Address)
		{
			Base.AddressProcessResult result = new Base.AddressProcessResult();
			result.ResultType = Base.ResultType.AddressGeocode;
			result.ResultProvider = Base.ResultProvider.FENTARO;

			Initialize();

			try
			{

				Encode(Address);

				// Uses the same test as Validate plus the engine's GeoCoded flag, and the
				// coordinate source is always reported as Address.
				if (_zipFourceEncode.OutZIPCode.IndexOf("-") > 0 && _zipFourceEncode.DPV != "N" && _zipFourceEncode.GeoCoded)
				{
					result.IsValid = true;
					result.LatLong.Latitude = Convert.ToDecimal(_zipFourceEncode.Latitude);
					result.LatLong.Longitude = Convert.ToDecimal(_zipFourceEncode.Longitude);
					result.LatLong.LatLongSource = Base.LatLongSource.Address;
				}
				else
				{
					result.IsValid = false;
				}
			}
			catch (Exception er)
			{
				throw new ApplicationException("Error geocoding address with FENTARO: " + er.ToString(), er);
			}

			result.ResultCode = ((int)_zipFourceEncode.ReturnCode).ToString();
			// Uses the raw engine version string, untrimmed and without the 'Version:' prefix that
			// Validate adds.
			result.ResultProviderVersion = _zipFource.ZIPFOURceVersion;

			return result;
		}

		/// <summary>
		/// Addresses that CanGeocode refuses are left out, as in ValidateList.
		/// </summary>
		public List<Base.AddressProcessResult> GeocodeList(List<Base.IAddress> AddressList)
		{
			List<Base.AddressProcessResult> results = new List<Base.AddressProcessResult>();
			foreach (Base.IAddress addr in AddressList)
			{
				if (CanGeocode(addr))
				{
					results.Add(Geocode(addr));
				}
			}
			return results;
		}

		/// <summary>
		/// Only an explicit Dispose closes the engine; the finalizer path only sets the flag. The
		/// _disposed flag makes repeated calls do nothing.
		/// </summary>
		protected virtual void Dispose(bool DisposeManagedResources)
		{
			if (!_disposed)
			{
				if (DisposeManagedResources)
				{
					if (_zipFource != null)
					{
						if (_zipFource.ZIP4Open)
						{
							_zipFource.Close();
						}
						_zipFource = null;
					}
				}
				_disposed = true;
			}
		}

		public void Dispose()
		{
			Dispose(true);
			GC.SuppressFinalize(this);
		}

		~FENTAROAdapter()
		{
			Dispose(false);
		}
	}




}
