/*
 * Validates US addresses with the Melissa address object and fills an AddressProcessResult with
 * the standardized address, delivery data and DPV outcome. Initialize creates the object if none
 * exists yet and points its US, RBDI and DPV data paths at _dataFiles. Validate reuses that object
 * and clears its properties before each address. ValidateList runs Validate on each address that
 * CanValidate accepts and skips the rest, so the output can be shorter than the input and its
 * positions need not match.
 */
using System;
using System.Collections.Generic;
using CYNONOR.AddressValidation.Base;

namespace CYNONOR.AddressValidation.Adapters
{
	[Serializable]
	public class MelissaAddressCheck : MelissaBase<ADDRESSOBJECTLib.IAddressCheck>, IAddressValidator, IDisposable
	{
		public MelissaAddressCheck() : base() { }
		public MelissaAddressCheck(string DataFilesPath) : base(DataFilesPath) { }

		protected override void Initialize()
		{
			// Creation runs only while no object exists, so later calls keep the current one. Any
			// failure, including a status other than SUCCESS, is wrapped in an
			// ApplicationException that carries the full inner exception text.
			if (_melissa == null)
			{
				try
				{
					_melissa = new ADDRESSOBJECTLib.AddressCheckClass();

					_melissa.SetPathToUSFiles(_dataFiles);
					_melissa.SetPathToRBDIFiles(_dataFiles);
					_melissa.SetPathToDPVFiles(_dataFiles);
					var status = _melissa.InitializeDataFiles();
					if (status != ADDRESSOBJECTLib.AddressObjectErrorCodes.SUCCESS)
						throw new ApplicationException("Error initializing Melissa Address Object - " + _melissa.GetInitializeErrorString());
				}
				catch (Exception ex)
				{
					throw new ApplicationException("Error initializing Melissa Address Object: " + ex.ToString(), ex);
				}
			}
		}

        /// <summary>
        /// Returns the earlier of the license expiration date and the US data expiration date.
        /// </summary>
        public DateTime? GetExpirationDate()
        {
            DateTime licenseExpiration = _melissa.GetLicenseExpirationDate();
            DateTime usExpiration = _melissa.GetUSExpirationDate();
            if (usExpiration < licenseExpiration)
                return usExpiration;
            else
                return licenseExpiration;
        }

		public bool CanValidate(IAddress Address)
		{
			// Only the exact codes 'US' and 'USA' are accepted.
			return ((Address.CountryCode == "US") || (Address.CountryCode == "USA"));
		}

		public AddressProcessResult Validate(IAddress Address)
		{
			AddressProcessResult result = new AddressProcessResult();

			result.ResultType = ResultType.AddressValidation;
			result.ResultProvider = ResultProvider.Melissa;
			// The version text is read before validation, so it is set even when the address
			// fails.
			result.ResultProviderVersion = String.Format("Build: {0}, Database Date: {1}", _melissa.GetBuildNumber(), _melissa.GetDatabaseDate().ToShortDateString());

			try
			{
				// Clearing first keeps values from the previous address out of this one.
				_melissa.ClearProperties();

				_melissa.Address = Address.StreetAddress;
				_melissa.City = Address.City;
				_melissa.State = Address.StateProvince;
				_melissa.Zip = Address.PostalCode;
				_melissa.CountryCode = Address.CountryCode;

                // A trailing ' BL.' in any case is cut off before verifying, so '12 Main BL.'
                // becomes '12 Main'; the check needs more than four characters.
                if ((_melissa.Address.Length > 4) && (_melissa.Address.Substring(_melissa.Address.Length - 4).ToUpper()==" BL."))
                {
                    _melissa.Address = _melissa.Address.Substring(0, _melissa.Address.Length - 4);
                }

                int resultCode = _melissa.VerifyAddress();

                // Zero from VerifyAddress means the address was not verified, and the address
                // fields are then left unset.
                if (resultCode == 0)
				{
					result.IsValid = false;
				}
				else
				{
					result.IsValid = true;
					result.Address.IsValid = true;

                    // The suite is appended to the standardized line and the result trimmed, so an
                    // empty suite leaves no trailing space.
                    result.Address.StreetAddress = (_melissa.Address + " " + _melissa.Suite).Trim();
                    result.Address.StreetNumber = _melissa.ParsedAddressRange;
                    result.Address.StreetPreDir = _melissa.ParsedPreDirection;
                    result.Address.StreetName = _melissa.ParsedStreetName;
                    result.Address.StreetSuffix = _melissa.ParsedSuffix;
                    result.Address.StreetPostDir = _melissa.ParsedPostDirection;
                    result.Address.UnitType = _melissa.ParsedSuiteName;
                    result.Address.UnitNumber = _melissa.ParsedSuiteRange;
                    result.Address.City = _melissa.City;
                    result.Address.StateProvince = _melissa.State;
                    result.Address.PostalCode = _melissa.Zip;
                    result.Address.PostalCodeExtended = _melissa.Plus4;
                    result.Address.DeliveryPoint = _melissa.DeliveryPointCode;
                    result.Address.CheckDigit = _melissa.DeliveryPointCheckDigit;
                    result.Address.CountryCode = _melissa.CountryCode;
                    result.Address.AddressType = _melissa.AddressTypeCode;
                    result.Address.CarrierRoute = _melissa.CarrierRoute;
					result.Address.CountyFIPS = _melissa.CountyFips;
					// IsCMRA is true only when the CMRA value is exactly 'Y'.
					result.Address.IsCMRA = (_melissa.CMRA == "Y");
                    result.Address.DeliveryType = _melissa.RBDI;
				}
			}
			catch (Exception exc)
			{
				throw new ApplicationException("Error validating address with Melissa: " + exc.ToString(), exc);
			}

            // The status, error and DPV fields are copied for valid and invalid results alike.
            result.ResultCode = _melissa.StatusCode;
            result.StatusCode = _melissa.ErrorCode;
            result.ResultDescription = _melissa.ErrorString;
            result.DPVFootnotes = _melissa.DPVFootnotes;
			result.DPVResult = DPVResultGet(_melissa.DPVFootnotes);

			return result;
		}

		/// <summary>
		/// A validated result needs footnote AA. After that, BB takes precedence over CC, and CC
		/// over N1, so 'AACC' gives SecondaryAddressInfoIncorrect. Without AA, or with AA but none
		/// of the others, the result is PrimaryAndSecondaryAddressNotValidated.
		/// </summary>
		private DPVResult DPVResultGet(string DPVFootnotes)
		{
			DPVResult result = DPVResult.None;
			if (DPVFootnotes.Contains("AA"))
			{
				if (DPVFootnotes.Contains("BB"))
					result = DPVResult.PrimaryAndSecondaryAddressValidated;
				else if (DPVFootnotes.Contains("CC"))
					result = DPVResult.SecondaryAddressInfoIncorrect;
				else if (DPVFootnotes.Contains("N1"))
					result = DPVResult.SecondaryAddressInfoMissing;
				else
					result = DPVResult.PrimaryAndSecondaryAddressNotValidated;
			}
			else
				result = DPVResult.PrimaryAndSecondaryAddressNotValidated;
			return result;
		}

		public List<AddressProcessResult> ValidateList(List<IAddress> AddressList)
		{
			List<AddressProcessResult> result = new List<AddressProcessResult>();

			foreach (IAddress address in AddressList)
			{
				if (CanValidate(address))
				{
					result.Add(Validate(address));
				}
			}

			return result;
		}
	}
}
