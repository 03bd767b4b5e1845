/*
 * Looks up coordinates for US and Canadian addresses by postal code rather than street, using
 * tables and a stored procedure on the geography database. Geocode sends CA addresses to
 * LatLongGetCanada and every other country to LatLongGetUSA. The US lookup tries the ZIP+4 table
 * first and falls back to the five-digit ZIP table only when no ZIP+4 row exists. Each lookup
 * opens its own connection and maps rows with Dapper into the private row classes.
 */
using System;
using System.Linq;
using System.Collections.Generic;
using System.Data.SqlClient;
using Dapper;
using Base = CYNONOR.AddressValidation.Base;

namespace CYNONOR.AddressValidation.Adapters
{
	public class MelissaGeocoder : Base.IAddressGeocoder
	{
		public bool CanGeocode(Base.IAddress Address)
		{
			return Address.CountryCode == "US" || Address.CountryCode == "USA" || Address.CountryCode == "CA";
		}

		public void Dispose(){}

		/// <summary>
		/// Ignores country and always takes the US path; an unmatched or rejected code returns the
		/// LatLong that a new result starts with.
		/// </summary>
		public Base.LatLong LatLongGet(string ZipCode, string Zip4)
		{
			return LatLongGetUSA(ZipCode, Zip4).LatLong;
		}

		public Base.AddressProcessResult Geocode(Base.IAddress Address)
		{
			Base.AddressProcessResult result;

			// Exact match on CA only; any other code, including a lower-case ca, goes to the US
			// lookup.
			switch (Address.CountryCode)
			{
				case "CA":
					result = LatLongGetCanada(Address);
					break;
				default:
					result = LatLongGetUSA(Address.PostalCode, Address.PostalCodeExtended);
					break;
			}

			return result;
		}

		private US_ZipCode_Zip4 GetZip4Info(string ZipCode, string Zip4)
		{
			using (SqlConnection cn = new SqlConnection(Database.GeographyConnection))
			{
				cn.Open();
				// Cross-joins the version extended property of US_ZipCode_Zip4_Final so each row
				// carries the data version. If that property is missing, the join returns no rows,
				// and more than one matching row makes SingleOrDefault throw.
				const string query = "select z4.ZipCode, z4.Zip4, z4.Latitude, z4.Longitude, z4.StatusCode, v.value as MelissaGeoVersion from US_ZipCode_Zip4_Final z4, sys.fn_listextendedproperty('version', 'schema', 'dbo', 'table', 'US_ZipCode_Zip4_Final', default, default) v where ZipCode = @ZipCode and Zip4 = @Zip4";
				return cn.Query<US_ZipCode_Zip4>(query, new { ZipCode, Zip4 }).SingleOrDefault();
			}
		}

		private US_ZipCode GetZipCode(string ZipCode)
		{
			using (SqlConnection cn = new SqlConnection(Database.GeographyConnection))
			{
				cn.Open();
				// Takes the version from the ZIP+4 table's property as well, and matches only
				// active ZIP rows.
				const string query = "select z.ZipCode, z.Latitude, z.Longitude, z.StatusCode, v.value as MelissaGeoVersion from US_ZipCode z, sys.fn_listextendedproperty('version', 'schema', 'dbo', 'table', 'US_ZipCode_Zip4_Final', default, default) v where z.ZipCode = @ZipCode and z.IsActive = 1";
				return cn.Query<US_ZipCode>(query, new { ZipCode }).SingleOrDefault();
			}
		}

		private Base.AddressProcessResult LatLongGetUSA(string ZipCode, string Zip4)
		{
			Base.AddressProcessResult result = new Base.AddressProcessResult();
			result.ResultType = Base.ResultType.AddressGeocode;
			result.ResultProvider = Base.ResultProvider.Melissa;

			try
			{
				US_ZipCode_Zip4 zip4Info = GetZip4Info(ZipCode, Zip4);

				if (zip4Info != null)
				{

					// Accepted status codes start with 9, 7, 4E, BE or RE, or equal R exactly. A
					// null StatusCode throws here and is wrapped below.
					if (zip4Info.StatusCode.StartsWith("9") ||
						zip4Info.StatusCode.StartsWith("7") ||
						zip4Info.StatusCode.StartsWith("4E") ||
						zip4Info.StatusCode.StartsWith("BE") ||
						zip4Info.StatusCode.StartsWith("RE") ||
						zip4Info.StatusCode == "R")
					{
						result.IsValid = true;
						result.LatLong.Latitude = zip4Info.Latitude;
						result.LatLong.Longitude = zip4Info.Longitude;
						result.ResultProviderVersion = zip4Info.MelissaGeoVersion;

						// A Zip4 of '0000' or a status of R marks the point as postal-code level,
						// and other accepted rows count as address level. The Zip4 check comes
						// first, so '0000' with status 9 gives PostalCode.
						if (Zip4 == "0000")
						{
							result.LatLong.LatLongSource = Base.LatLongSource.PostalCode;
						}
						else if (zip4Info.StatusCode == "R")
						{
							result.LatLong.LatLongSource = Base.LatLongSource.PostalCode;
						}
						else
						{
							result.LatLong.LatLongSource = Base.LatLongSource.Address;
						}
					}
					else if (zip4Info.StatusCode == "5")
					{
						// Status 5 is accepted, but always at postal-code level.
						result.IsValid = true;
						result.LatLong.Latitude = zip4Info.Latitude;
						result.LatLong.Longitude = zip4Info.Longitude;
						result.LatLong.LatLongSource = Base.LatLongSource.PostalCode;
						result.ResultProviderVersion = zip4Info.MelissaGeoVersion;
					}
					else
					{
						result.IsValid = false;
					}
				}
				else
				{
					// The ZIP-only fallback runs only when no ZIP+4 row was found. A row that was
					// found but has a rejected status has already ended as invalid above.
					var zipCodeInfo = GetZipCode(ZipCode);

					if (zipCodeInfo != null)
					{
						// Only status 5 is accepted from the ZIP table. Any other status, or no
						// row at all, leaves IsValid and the version as the new result has them.
						if (zipCodeInfo.StatusCode == "5")
						{
							result.IsValid = true;
							result.LatLong.Latitude = zipCodeInfo.Latitude;
							result.LatLong.Longitude = zipCodeInfo.Longitude;
							result.LatLong.LatLongSource = Base.LatLongSource.PostalCode;
							result.ResultProviderVersion = zipCodeInfo.MelissaGeoVersion;
						}
					}
				}
			}
			catch (Exception er)
			{
				throw new ApplicationException("Error geocoding address with Melissa: " + er.ToString(), er);
			}

			return result;
		}

		private CA_PostalCode_LatLong GetPostalCodeInfo(string PostalCode, string PostalCodeExtended)
		{
			using (SqlConnection cn = new SqlConnection(Database.GeographyConnection))
			{
				cn.Open();
				// Passes both postal-code halves to uspCanadaGeocode. The Canadian path has no
				// try, so database errors reach the caller unwrapped.
				return cn.Query<CA_PostalCode_LatLong>("uspCanadaGeocode", new { PostalCode, PostalCodeExtended }, commandTimeout: default(int?), commandType: System.Data.CommandType.StoredProcedure).SingleOrDefault();
			}
		}

		private Base.AddressProcessResult LatLongGetCanada(Base.IAddress Address)
		{
			Base.AddressProcessResult result = new Base.AddressProcessResult();
			result.ResultType = Base.ResultType.AddressGeocode;
			result.ResultProvider = Base.ResultProvider.Melissa;
			// Other and IsValid false stay set when no usable row comes back.
			result.LatLong.LatLongSource = Base.LatLongSource.Other;
			result.IsValid = false;

			var postalCodeInfo = GetPostalCodeInfo(Address.PostalCode, Address.PostalCodeExtended);
			// A zero latitude or longitude is treated as no coordinate, so a row with either value
			// at 0 leaves the result invalid.
			if (postalCodeInfo != null && postalCodeInfo.Latitude != 0 && postalCodeInfo.Longitude != 0)
			{
				result.LatLong.Latitude = postalCodeInfo.Latitude;
				result.LatLong.Longitude = postalCodeInfo.Longitude;
				// Reported at address level even though the lookup key is the postal code.
				result.LatLong.LatLongSource = Base.LatLongSource.Address;
				result.IsValid = true;
			}

			return result;
		}

		private class US_ZipCode_Zip4
		{
			public string ZipCode { get; set; }
			public string Zip4 { get; set; }
			public decimal Latitude { get; set; }
			public decimal Longitude { get; set; }
			public string StatusCode { get; set; }
			public string MelissaGeoVersion { get; set; }
		}

		private class CA_PostalCode_LatLong
		{
			public decimal Latitude { get; set; }
			public decimal Longitude { get; set; }
		}

		private class US_ZipCode
		{
			public string ZipCode { get; set; }
			public decimal Latitude { get; set; }
			public decimal Longitude { get; set; }
			public string StatusCode { get; set; }
			public string MelissaGeoVersion { get; set; }
		}

		/// <summary>
		/// Addresses that CanGeocode refuses are dropped, so positions in the result need not match
		/// the input.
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
	}
}
