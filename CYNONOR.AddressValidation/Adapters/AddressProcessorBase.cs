/*
 * Gates address validation and geocoding on a country list fixed at construction, and leaves the
 * actual lookup to subclasses. Validate and Geocode check the address's CountryCode against that
 * list. When it matches, they hand off to the subclass's ValidateAndGeocode with a ResultType
 * naming the requested operation; otherwise they return null. The list methods apply the same
 * check to each item, so unsupported addresses are dropped from the output rather than appearing
 * as null entries, and output order follows input order.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace CYNONOR.AddressValidation.Adapters
{
    public abstract class AddressProcessorBase : Base.IAddressValidator, IDisposable, Base.IAddressGeocoder
    {
        #region Member Variables

        protected bool _disposed;
        /// <summary>
        /// Matched by exact string comparison through LINQ Contains, so "us" does not match "US".
        /// The same list gates both validation and geocoding.
        /// </summary>
        protected string[] _allowedCountryList;

        #endregion
        #region IAddressValidator/IAddressGeocoder Implementation

        public bool CanValidate(Base.IAddress Address)
        {
            return _allowedCountryList.Contains(Address.CountryCode);
        }

        public Base.AddressProcessResult Validate(Base.IAddress Address)
        {
            if (this.CanValidate(Address))
            {
                return this.ValidateAndGeocode(Address, Base.ResultType.AddressValidation);
            }

            return null;
        }

        public List<Base.AddressProcessResult> ValidateList(List<Base.IAddress> AddressList)
        {
            List<Base.AddressProcessResult> results = new List<Base.AddressProcessResult>();

            foreach (Base.IAddress address in AddressList)
            {
                // The result list can be shorter than AddressList; for example, three inputs with
                // one unsupported country yield two results, in input order.
                if (this.CanValidate(address))
                {
                    results.Add(this.Validate(address));
                }
            }

            return results;
        }

        public bool CanGeocode(Base.IAddress Address)
        {
            return this._allowedCountryList.Contains(Address.CountryCode);
        }

        public Base.AddressProcessResult Geocode(Base.IAddress Address)
        {
            if (this.CanGeocode(Address))
            {
                return this.ValidateAndGeocode(Address, Base.ResultType.AddressGeocode);
            }

            return null;
        }

        public List<Base.AddressProcessResult> GeocodeList(List<Base.IAddress> AddressList)
        {
            List<Base.AddressProcessResult> results = new List<Base.AddressProcessResult>();

            foreach (Base.IAddress address in AddressList)
            {
                if (this.CanGeocode(address))
                {
                    results.Add(this.Geocode(address));
                }
            }

            return results;
        }

        #endregion

        /// <summary>
        /// The ResultType tells the subclass whether the caller came through Validate or Geocode.
        /// </summary>
        protected abstract Base.AddressProcessResult ValidateAndGeocode(Base.IAddress Address, Base.ResultType ResultType);

        public abstract DateTime? GetExpirationDate();

        #region IDisposable Implementation

        protected virtual void Dispose(bool DisposeManagedResources)
        {
            // The flag makes a repeated Dispose call, or a later finalizer run, a no-op.
            if (!_disposed)
            {
                _disposed = true;
            }
        }

        public void Dispose()
        {
            this.Dispose(true);
            // After explicit disposal the finalizer below has nothing left to do, so it is
            // skipped.
            GC.SuppressFinalize(this);
        }

        #endregion

      

        #region Destructor

        ~AddressProcessorBase()
        {
            Dispose(false);
        }

        #endregion

        #region Constructor

        public AddressProcessorBase(string[] AllowedCountries)
        {
            this._allowedCountryList = AllowedCountries;
        }

        #endregion
    }
}
