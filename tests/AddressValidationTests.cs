/*
 * Unit tests for the address-processing library, run without the services. Sub builds sub-results,
 * and Compose hands them to the composite's private merge step. The tests then check which
 * sub-result wins for validation and for geocoding, and what a failed validation keeps. Other
 * tests wrap FixedValidator, which returns one prepared result for any address, in
 * SuiteValidatorAdapter, check Phone's splitting without a lookup, and ask the factory for a
 * geocoder while Settings.With has logging switched on.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using CYNONOR.AddressValidation;
using CYNONOR.AddressValidation.Base;
using Xunit;

namespace Geography.Tests
{
    public class AddressValidationTests
    {
        /// <summary>
        /// Input builds a new object on each call, so no test can change another's input. Its
        /// street, city, state and both postal fields are the values the failed-validation test
        /// expects back unchanged.
        /// </summary>
        static AddressCleansed Input() => new AddressCleansed { StreetAddress = "12 Elm St", City = "Springfield", StateProvince = "IL", PostalCode = "62701", PostalCodeExtended = "1234", CountryCode = "US" };

        /// <summary>
        /// Sub sets only what the composite compares: provider, result type and validity, the
        /// street as a marker that shows which sub-result won, and the LatLongSource that ranks
        /// geocodes. Street defaults to empty and source to None.
        /// </summary>
        static AddressProcessResult Sub(ResultProvider provider, ResultType type, bool valid, string street = "", LatLongSource source = LatLongSource.None)
        {
            var result = new AddressProcessResult { ResultProvider = provider, ResultType = type, IsValid = valid };
            result.Address.StreetAddress = street;
            result.LatLong.LatLongSource = source;
            return result;
        }

        // The composite builds its processors from the configured order (tests/App.config: 7,9, BingMaps
        // before Google) and takes none from outside, so its own choice, the internal
        // CompositeResultUpdate, is called on the sub-results.
        static AddressProcessResult Compose(IAddress input, params AddressProcessResult[] subResults)
        {
            // The sub-results go into SubResults of an otherwise empty result.
            // CompositeResultUpdate then fills in that same object, which is why the tests can
            // read the outcome from the object Compose returns.
            var result = new AddressProcessResult();
            result.SubResults.AddRange(subResults);
            using (var composite = new AddressProcessorComposite())
            {
                // GetMethod with Instance and NonPublic finds the method by name only. If the name
                // stops matching, GetMethod returns null and Invoke throws a
                // NullReferenceException. An exception thrown inside the method arrives wrapped in
                // a TargetInvocationException.
                typeof(AddressProcessorComposite).GetMethod("CompositeResultUpdate", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(composite, new object[] { result, input });
            }
            return result;
        }

        [Fact]
        public void Composite_takes_the_valid_validation_of_the_provider_earliest_in_the_configured_order()
        {
            // Google comes first in this list, yet BingMaps is expected to win, so list position
            // does not decide. The second Google result and the Melissa result are extra valid
            // candidates that must lose.
            var result = Compose(Input(),
                Sub(ResultProvider.Google, ResultType.AddressValidation, true, "1 Google St"),
                Sub(ResultProvider.BingMaps, ResultType.AddressValidation, true, "1 Bing St"),
                Sub(ResultProvider.Google, ResultType.AddressValidation, true, "2 Google St"),
                Sub(ResultProvider.Melissa, ResultType.AddressValidation, true, "1 Melissa St")); // not in the order

            Assert.True(result.IsValid);
            Assert.Equal(ResultProvider.BingMaps, result.ResultProvider);
            Assert.Equal("1 Bing St", result.Address.StreetAddress);
        }

        [Fact]
        public void Composite_ranks_geocodes_by_LatLongSource()
        {
            // Rooftop from Google is expected to beat PostalCode from BingMaps, even though
            // BingMaps is earlier in the configured order. The invalid result with the User source
            // must not win either.
            var result = Compose(Input(),
                Sub(ResultProvider.BingMaps, ResultType.AddressGeocode, true, source: LatLongSource.PostalCode),
                Sub(ResultProvider.Google, ResultType.AddressGeocode, true, source: LatLongSource.Rooftop),
                Sub(ResultProvider.BingMaps, ResultType.AddressGeocode, false, source: LatLongSource.User));

            Assert.Equal(ResultProvider.Google, result.ResultProvider);
            Assert.Equal(LatLongSource.Rooftop, result.LatLong.LatLongSource);
        }

        [Fact]
        public void A_failed_validation_keeps_the_input_address_and_the_DPV_data_of_the_Melissa_result()
        {
            // Both sub-results are invalid. The composite is expected to report the input's
            // address fields rather than either street, and still copy the DPV footnotes and DPV
            // result from the Melissa sub-result.
            var melissa = Sub(ResultProvider.Melissa, ResultType.AddressValidation, false, "12 ELM ST");
            melissa.DPVFootnotes = "AAN1";
            melissa.DPVResult = DPVResult.SecondaryAddressInfoMissing;

            var result = Compose(Input(), Sub(ResultProvider.BingMaps, ResultType.AddressValidation, false, "1 Bing St"), melissa);

            Assert.False(result.IsValid);
            Assert.Equal(new[] { "12 Elm St", "Springfield", "IL", "62701", "1234" },
                new[] { result.Address.StreetAddress, result.Address.City, result.Address.StateProvince, result.Address.PostalCode, result.Address.PostalCodeExtended });
            Assert.Equal("AAN1", result.DPVFootnotes);
            Assert.Equal(DPVResult.SecondaryAddressInfoMissing, result.DPVResult);
        }

        [Theory]
        [InlineData(DPVResult.SecondaryAddressInfoMissing, false)]
        [InlineData(DPVResult.PrimaryAndSecondaryAddressValidated, true)]
        public void SuiteValidatorAdapter_makes_a_valid_result_with_missing_suite_information_invalid(DPVResult dpv, bool stillValid)
        {
            // Both validity flags start true, so any false in the output must come from the
            // adapter.
            var result = new AddressProcessResult { IsValid = true, DPVResult = dpv };
            result.Address.IsValid = true;

            // FixedValidator ignores the address it is given, so Input() only has to be a valid
            // argument here.
            using (var validator = new SuiteValidatorAdapter(new FixedValidator(result)))
            {
                var validated = validator.Validate(Input());

                Assert.Equal(stillValid, validated.IsValid);
                Assert.Equal(stillValid, validated.Address.IsValid);
            }
        }

        [Theory]
        [InlineData("(555) 123-4567 x89", "555", "123", "4567", "89", "555-123-4567 x89")]
        [InlineData("123-4567", "", "123", "4567", "", "123-4567")]
        public void Phone_without_validation_parses_the_digits_into_their_parts(string number, string area, string prefix, string suffix, string extension, string formatted)
        {
            // Passing false as the third argument skips the lookup, so only the digits are split.
            // In the first row the brackets, space, dash and x are dropped. The formatted form
            // joins area, prefix and suffix with dashes and adds " x" plus the extension. A
            // seven-digit number has no area code and formats as prefix-suffix.
            var phone = new Phone(number, "62701", false);

            Assert.True(phone.IsValid);
            Assert.Equal(new[] { area, prefix, suffix, extension }, new[] { phone.AreaCode, phone.Prefix, phone.Suffix, phone.Extension });
            Assert.Equal(formatted, phone.FormattedPhone);
        }

        [Fact]
        public void Phone_without_digits_is_invalid_and_formatted_as_given()
        {
            var phone = new Phone("unknown", "62701", false);

            Assert.Equal((false, "unknown"), (phone.IsValid, phone.FormattedPhone));
        }

        [Fact]
        public void With_logging_a_provider_without_a_geocoder_gives_no_geocoder()
        {
            // The setting holds only while the lambda runs, so the null check has to sit inside
            // it.
            Settings.With("EnableLogging=true", () => Assert.Null(new AddressProcessorFactory().GeocoderGet(ResultProvider.DOTS)));
        }
    }

    /// <summary>A validator that answers every address with the same result.</summary>
    class FixedValidator : IAddressValidator
    {
        readonly AddressProcessResult _result;
        public FixedValidator(AddressProcessResult result) { _result = result; }
        public bool CanValidate(IAddress Address) => true;
        public AddressProcessResult Validate(IAddress Address) => _result;
        /// <summary>
        /// Each address is mapped through Validate, so the list holds the same result object once
        /// per address.
        /// </summary>
        public List<AddressProcessResult> ValidateList(List<IAddress> AddressList) => AddressList.Select(Validate).ToList();
        public DateTime? GetExpirationDate() => null;
        public void Dispose() { }
    }
}
