/*
 * Validates Canadian addresses by calling a SOAP web service whose URL and license key come from
 * configuration, then copies the standardized parts into an AddressProcessResult. AddressFind
 * builds a fresh client for each call. When the reply has no error, it fills the result and then
 * runs a stored procedure on the geography database through IncrementValidationCount. Any failure,
 * including one in that database step, aborts the client and is rethrown as an
 * ApplicationException.
 */
using System;
using System.ServiceModel;
using System.Data.SqlClient;
using CYNONOR.AddressValidation.Base;

namespace CYNONOR.AddressValidation.Adapters
{
    /// <summary>
    /// An adapter for adding Canadian address validation via the DOTS web service
    /// </summary>
	/// <remarks>
	/// <para><b>Core Responsibilities:</b> Initializes an instance, and provides access to DOTS Web Service</para>
	/// <para><b>Acquisitions:</b> None</para>
	/// <para><b>Releases:</b> None</para>
	/// </remarks>
    internal class DOTSCanadaAdapter : CachingAddressProcessor
    {

        /// <summary>
        /// Default constructor - sets up operation list and other defaults
        /// </summary>
		public DOTSCanadaAdapter()
			: base(new string[] { "CA" })
		{
			// The base constructor receives only the country code CA, and the provider is recorded
			// on the field inherited from the base class.
			_resultProvider = ResultProvider.DOTS;
		}

        /// <summary>
        /// Opens its own connection on each call and runs uspCanadaValidationIncrementCount with no
        /// parameters, reading through every row it returns. Convert.ToInt32 throws a
        /// FormatException if either setting is not numeric, and that happens before any database
        /// work.
        /// </summary>
        private void IncrementValidationCount()
		{
			var limit = Convert.ToInt32(AddressValidationConfig.GetSetting("DOTSMonthlyLimit"));
			var warn = Convert.ToInt32(AddressValidationConfig.GetSetting("DOTSMonthlyWarnAmount"));

			using (var cn = new SqlConnection(Database.GeographyConnection))
			{
				cn.Open();
				using (var cmd = cn.CreateCommand())
				{
					cmd.CommandType = System.Data.CommandType.StoredProcedure;
					cmd.CommandText = "uspCanadaValidationIncrementCount";
					using(var rd = cmd.ExecuteReader())
					{
						while(rd.Read())
						{
							var totalCount = Convert.ToInt32(rd["TotalMonthCount"]);
							var monthDate = Convert.ToDateTime(rd["MonthStartDate"]);
						}
					}
				}
			}
		}

		protected override AddressProcessResult AddressFind(IAddress Address, ResultType AddressResultType)
		{
			AddressProcessResult result = new AddressProcessResult();
			result.ResultType = ResultType.AddressValidation;

			result.ResultProvider = ResultProvider.DOTS;

			// A new client is built for every address, and closed (or aborted on an error) after it.
			BasicHttpBinding binding = new BasicHttpBinding();
			EndpointAddress endpoint = new EndpointAddress(new Uri(AddressValidationConfig.GetSetting("DOTSServiceUrl"), UriKind.Absolute));
			CYNONOR.AddressValidation.ServiceObjects.DOTSValidateCanadaSoapClient client = new CYNONOR.AddressValidation.ServiceObjects.DOTSValidateCanadaSoapClient(binding, endpoint);

			ServiceObjects.Address response;
			string license = AddressValidationConfig.GetSetting("DOTSLicense");

			try
			{
				response = client.ValidateCanadianAddress(Address.StreetAddress, Address.City, Address.StateProvince, Address.PostalCode, license);

				// A null Error is the only success test applied to the reply.
				if (response.Error == null)
				{
					result.IsValid = true;
					result.Address.IsValid = true;
					// Non-overlapping replacement collapses each pair of spaces, so 'A  B' becomes
					// 'A B', but a run of three spaces still leaves a double space.
					result.Address.StreetAddress = response.Address1.Replace("  ", " ");
					result.Address.StreetNumber = response.AddressNumberFragment;
					result.Address.StreetName = response.StreetNameFragment;
					result.Address.StreetSuffix = response.StreetTypeFragment;
					result.Address.StreetPreDir = response.DirectionalCodeFragment;
					result.Address.UnitType = response.UnitTypeFragment;
					result.Address.UnitNumber = response.UnitNumberFragment;
					result.Address.City = response.Municipality;
					result.Address.StateProvince = response.Province;
					// Spaces are stripped and the six characters are split three and three, so
					// 'K1A 0B1' gives 'K1A' here and '0B1' on the next line. A code shorter than
					// six characters makes one of the Substring calls throw, which is caught
					// below.
					result.Address.PostalCode = response.PostalCode.Replace(" ", "").Substring(0, 3);
					result.Address.PostalCodeExtended = response.PostalCode.Replace(" ", "").Substring(3, 3);
					result.Address.CountryCode = Address.CountryCode;

					// Runs only for successful replies and inside the try, so a database failure
					// here surfaces as the wrapped ApplicationException and the filled result is
					// not returned.
					IncrementValidationCount();
				}
				else
				{
					result.IsValid = false;
					// On a service error the address fields keep their defaults, and only the
					// error number and description are copied.
					result.ResultCode = response.Error.Number;
					result.ResultDescription = response.Error.Desc;
				}
				client.Close();
			}
			catch(Exception er)
			{
				// Abort tears the channel down without the graceful shutdown that Close attempts.
				// The original exception is kept as the inner exception.
				client.Abort();
				throw new ApplicationException("Error validating address with DOTS Web Service: " + er.ToString(), er);
			}

			return result;
		}

	}
}
