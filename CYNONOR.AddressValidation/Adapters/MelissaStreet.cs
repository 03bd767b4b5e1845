/*
 * Wraps a Melissa street-data object to list the street ranges that match a street name within a
 * ZIP code. Initialize creates and loads the object once, using _dataFiles as both data paths. Any
 * load failure becomes an ApplicationException. FindStreet walks the matching records with
 * FindStreet and FindStreetNext and copies each current record into a StreetRange.
 */
using System;
using System.Collections.Generic;
using ADDRESSOBJECTLib;
using CYNONOR.AddressValidation.Base;

namespace CYNONOR.AddressValidation.Adapters
{
	[Serializable]
	public class MelissaStreet : MelissaBase<IStreetData>
	{
		protected override void Initialize()
		{
			if (_melissa == null)
			{
				try
				{
					_melissa = new StreetDataClass();
					// A non-success code throws inside the try, so the catch below wraps that
					// exception a second time.
					if (_melissa.Initialize(_dataFiles, _dataFiles, "") != AddressObjectErrorCodes.AOTPError_Success)
					{
						throw new ApplicationException("Error initializing Melissa StreetData Object - " + _melissa.GetInitializeErrorString());
					}
				}
				catch (Exception ex)
				{
					throw new ApplicationException("Error initializing Melissa StreetData Object: " + ex.ToString(), ex);
				}
			}
		}

		public List<StreetRange> FindStreet(string StreetName, string ZipCode)
		{
			var returnResult = new List<StreetRange>();
			bool MoreToFind = false;
			// A return of 1 means a record is current; otherwise the loop is skipped and an empty
			// list is returned. _melissa is used without a null check.
			MoreToFind = _melissa.FindStreet(StreetName, ZipCode, false) == 1;

			while (MoreToFind)
			{
				int tmpInt;

				StreetRange newStreetRange = new StreetRange();

				newStreetRange.AddressType = _melissa.AddressType;
				newStreetRange.CarrierRoute = _melissa.CarrierRoute;
				newStreetRange.Company = _melissa.Company;
				newStreetRange.CountyFips = _melissa.CountyFips;
				newStreetRange.Zip4High = _melissa.Plus4High;
				newStreetRange.Zip4Low = _melissa.Plus4Low;
				newStreetRange.StreetPostDir = _melissa.PostDirection;
				newStreetRange.StreetPreDir = _melissa.PreDirection;
				// Numeric ranges are normalized, so "0012" becomes "12"; a value that does not
				// parse, such as "12A", is kept unchanged.
				if (int.TryParse(_melissa.PrimaryRangeHigh, out tmpInt))
				{
					newStreetRange.StreetNumberHigh = tmpInt.ToString();
				}
				else
				{
					newStreetRange.StreetNumberHigh = _melissa.PrimaryRangeHigh;
				}

				if (int.TryParse(_melissa.PrimaryRangeLow, out tmpInt))
				{
					newStreetRange.StreetNumberLow = tmpInt.ToString();
				}
				else
				{
					newStreetRange.StreetNumberLow = _melissa.PrimaryRangeLow;
				}

				newStreetRange.StreetNumberOddEven = _melissa.PrimaryRangeOddEven;
				newStreetRange.StreetName = _melissa.StreetName;
				newStreetRange.StreetSuffix = _melissa.Suffix;
				newStreetRange.UnitType = _melissa.SuiteName;
				newStreetRange.UnitNumberHigh = _melissa.SuiteRangeHigh;
				newStreetRange.UnitNumberLow = _melissa.SuiteRangeLow;
				newStreetRange.UnitNumberOddEven = _melissa.SuiteRangeOddEven;
				newStreetRange.ZipCode = _melissa.Zip;

				returnResult.Add(newStreetRange);

				// Advances to the next match; the record fields read above change with each call.
				MoreToFind = _melissa.FindStreetNext() == 1;
			}

			return returnResult;
		}
	}
}
