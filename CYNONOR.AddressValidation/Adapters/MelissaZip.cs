/*
 * Looks up and validates US ZIP codes through a COM ZIP-data object that Initialize creates from
 * the base class's path and license. FindZip returns the first match, and FindZipRecords walks
 * every match with FindZipNext. Both copy the object's current record through GetZipFromMelissa,
 * so that call must follow a successful find. PostalCodeValidateList splits a delimited string,
 * sorts the codes into good, bad and duplicate lists, and can log a sample of each.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Melissa = ADDRESSOBJECTLib;
using CYNONOR.AddressValidation.Base;
using CYNONOR.AddressValidation.Logging;

namespace CYNONOR.AddressValidation.Adapters
{
	[Serializable]
    public class MelissaZip : MelissaBase<Melissa.IZipCodeData>
	{

		public MelissaZip() : base() { }

		public MelissaZip(string DataFilesPath) : base(DataFilesPath) {	}

		public string Version
		{
			// The database date uses the current culture's short date pattern.
			get { return string.Format("Build: {0}, Database Date: {1}", _melissa.GetBuildNumber(), _melissa.GetDatabaseDate().ToShortDateString()); }
		}

		protected override void Initialize()
		{
			if (_melissa == null)
			{
				try
				{
					_melissa = new Melissa.ZipCodeDataClass();
					_melissa.SetLicenseString(_license);
					// The same folder is passed for both path arguments. A non-Ok code throws
					// inside the try, so the catch below wraps it a second time and the message
					// nests the initialize error string.
					var result = _melissa.Initialize(_dataFiles, _dataFiles, "");

					if (result != Melissa.AddressObjectErrorCodes.InitializeOk)
					{
						throw new ApplicationException("Error initializing Melissa ZipData Object - " + _melissa.GetInitializeErrorString());
					}
				}
				catch (Exception er)
				{
					throw new ApplicationException("Error initializing Melissa ZipData Object: " + er.ToString(), er);
				}
			}
		}

		public ZipCode FindZip(string ZipCode)
		{
			ZipCode zip = null;

			try
			{
                var result = this._melissa.FindZip(ZipCode, 1);
				// A return of 1 is treated as a hit; any other value gives null rather than an
				// exception.
				if (result == 1)
				{
					zip = GetZipFromMelissa();
				}
			}
			catch (Exception er)
			{
				throw new ApplicationException("Error finding postal code with Melissa: " + er.ToString(), er);
			}

			return zip;
		}

		public List<ZipCode> FindZipRecords(string ZipCode)
		{
			var records = new List<ZipCode>();

			try
			{
				var result = _melissa.FindZip(ZipCode, 0);

				if (result == 1)
				{
					records.Add(GetZipFromMelissa());
					// The first record is copied before the loop, and the loop stops at the first
					// FindZipNext return other than 1.
					while (_melissa.FindZipNext() == 1)
					{
						records.Add(GetZipFromMelissa());
					}

				}
			}
			catch (Exception er)
			{
				throw new ApplicationException("Error finding postal code with Melissa: " + er.ToString(), er);
			}

			return records;
		}

		private ZipCode GetZipFromMelissa()
		{
			// Copies the fields of the record made current by the last successful find or
			// find-next call.
			return new ZipCode()
			{
				AreaCode = _melissa.AreaCode,
				Automation = _melissa.Automation,
				City = _melissa.City,
				CityAbbreviation = _melissa.CityAbbreviation,
				CountyFips = _melissa.CountyFips,
				CountyName = _melissa.CountyName,
				FacilityCode = _melissa.FacilityCode,
				FinanceNumber = _melissa.FinanceNumber,
				Msa = _melissa.Msa,
				Pmsa = _melissa.Pmsa,
				State = _melissa.State,
				TimeZone = _melissa.TimeZone,
				TimeZoneCode = _melissa.TimeZoneCode,
				ZipType = _melissa.ZipType
			};
		}

		public bool PostalCodeValidate(string PostalCode)
		{
			bool result;

			try
			{
				int v;
				// A code must parse as an Int32 and be exactly five characters before it is looked
				// up. '1234' and 'ABCDE' fail without a lookup, and a null code fails the parse
				// and returns false.
				bool parseResult = Int32.TryParse(PostalCode, out v);
				if (parseResult == false)
				{
					result = false;
				}
				else
				{
					if (PostalCode.Length != 5)
					{
						result = false;
					}
					else
					{
						result = this._melissa.FindZip(PostalCode, 0) == 1;
					}

					this._melissa.FindZip(PostalCode, 0);
				}
			}
			catch (Exception er)
			{
				throw new ApplicationException("Error validating postal code with Melissa: " + er.ToString(), er);
			}

			return result;
		}

		public void PostalCodeValidateList(string PostalCodeList, char Delimiter, out List<string> PostalCodesGood, out List<string> PostalCodesBad, out List<string> PostalCodesDuplicate)
		{
			// All spaces are removed first, so '10001, 10002' split on ',' gives '10001' and
			// '10002'. An empty piece from a trailing delimiter fails validation and lands in the
			// bad list.
			PostalCodeList = PostalCodeList.Replace(" ", "");
			List<string> postalCodes = new List<string>(PostalCodeList.Split(Delimiter));
			PostalCodesBad = new List<string>();
			PostalCodesDuplicate = new List<string>();
			PostalCodesGood = new List<string>();

			foreach (string pc in postalCodes)
			{
				if (!PostalCodeValidate(pc))
				{
					PostalCodesBad.Add(pc);
				}
			}

			// List.Remove drops one occurrence per call, and the bad list holds one entry per
			// failing occurrence, so every bad occurrence is removed.
			foreach (string pc in PostalCodesBad)
			{
				postalCodes.Remove(pc);
			}

			// Example: '10001,abc,10001' gives bad ['abc'], then good ['10001'] and duplicate
			// ['10001'], provided 10001 is found.
			PostalCodesGood = RemoveDups(postalCodes, PostalCodesDuplicate);

			// Logging runs when the setting equals 'true' in any letter case. The space-stripped
			// input is logged with the first five entries of each list joined by commas.
			if (AddressValidationConfig.GetSetting("EnableLogging").ToLower() == "true")
			{
				ZipLogger logger = new ZipLogger();
				logger.Log(Version, PostalCodeList, string.Join(",", PostalCodesBad.Take(5).ToArray()), string.Join(",", PostalCodesDuplicate.Take(5).ToArray()), string.Join(",", PostalCodesGood.Take(5).ToArray()));
			}
		}

		/// <summary>
		/// Keeps the first occurrence of each code and adds every later repeat to
		/// PostalCodesDuplicate, so a code seen three times appears there twice. The kept list is
		/// sorted before it is returned.
		/// </summary>
		private List<string> RemoveDups(List<string> PostalCodeList, List<string> PostalCodesDuplicate)
		{
			List<string> postalCodes = new List<string>();

			foreach (string pc in PostalCodeList)
			{
				if (!postalCodes.Contains(pc))
				{
					postalCodes.Add(pc);
				}
				else
				{
					PostalCodesDuplicate.Add(pc);
				}
			}
			postalCodes.Sort();

			return postalCodes;
		}

	}
}
