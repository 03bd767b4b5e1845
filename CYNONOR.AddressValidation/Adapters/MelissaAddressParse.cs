/*
 * Splits a US or Canadian address into street parts and last-line parts with the Melissa parse
 * object. Initialize creates and initializes that object once from _dataFiles. ParseAddress parses
 * the street line with the parser for the country code and copies the street parts only when
 * parsing succeeds. It then always parses a rebuilt last line to get the city, state, zip and
 * plus-four.
 */
using System;
using ADDRESSOBJECTLib;
using CYNONOR.AddressValidation.Base;

namespace CYNONOR.AddressValidation.Adapters
{
    public class MelissaAddressParse : MelissaBase<IParse>
	{
		public MelissaAddressParse() : base() { }
		public MelissaAddressParse(string DataFilesPath) : base(DataFilesPath) { }

		protected override void Initialize()
		{
			if (_melissa == null)
			{
				try
				{
                    _melissa = new ParseClass();
                    // Initialization is given the data path, and a status other than SUCCESS
                    // throws with that path in the message; any failure is then wrapped once more
                    // with the inner exception text.
                    var status = _melissa.Initialize(_dataFiles);
                    if (status != AddressObjectErrorCodes.SUCCESS)
                        throw new ApplicationException("Error initializing Melissa Parse Object." +
                            " (Data path = '" + _dataFiles + "')");
                }
                catch (Exception ex)
                {
                    throw new ApplicationException("Error initializing Melissa Parse Object: " + ex.ToString(), ex);
                }
            }
		}

		public ParsedAddress ParseAddress(IAddress Address)
		{
			ParsedAddress result = new ParsedAddress();

			bool isParsed = false;
			// Only the exact codes 'US' and 'CA' are parsed, so other codes, including 'USA',
			// leave the street parts empty.
			if (Address.CountryCode == "US")
				isParsed = (_melissa.Parse(Address.StreetAddress) != 0);
			else if (Address.CountryCode == "CA")
				isParsed = (_melissa.ParseCanadian(Address.StreetAddress) != 0);

			if (isParsed)
			{
				result.StreetAddress = Address.StreetAddress;
                result.CountryCode = Address.CountryCode;
                result.StreetName = _melissa.StreetName;
                result.StreetNumber = _melissa.Range;
                result.StreetPostDir = _melissa.PostDirection;
                result.StreetPreDir = _melissa.PreDirection;
                result.StreetSuffix = _melissa.Suffix;
                result.UnitType = _melissa.SuiteName;
                result.UnitNumber = _melissa.SuiteNumber;
			}

            // The line is rebuilt as 'City, ST 12345-6789' from the input fields, and the city,
            // state and codes then come from the parser's reading of that line rather than
            // straight from the input.
            var lastLine = String.Format("{0}, {1} {2}-{3}", Address.City, Address.StateProvince, Address.PostalCode, Address.PostalCodeExtended);
            _melissa.LastLineParse(lastLine);
            result.City = _melissa.City;
            result.StateProvince = _melissa.State;
            result.PostalCode = _melissa.Zip;
            result.PostalCodeExtended = _melissa.Plus4;
			return result;
		}
	}
}
