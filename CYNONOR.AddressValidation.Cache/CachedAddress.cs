/*
 * A serializable cache record that keeps a result together with its provider, address and save
 * time, so it can judge its own age.
 */
using System;
using CYNONOR.AddressValidation.Base;

namespace CYNONOR.AddressValidation.Cache
{
    [Serializable]
    public class CachedAddress
    {
        public DateTime ResultDate { get; set; }
        public ResultProvider ResultProvider { get; set; }
        public IAddress Address { get; set; }
        public AddressProcessResult Result { get; set; }

        public bool IsExpired()
        {
            int AddressCacheExpirationDays = Convert.ToInt32(AddressValidationConfig.GetSetting("AddressCacheExpirationDays"));
            // With a setting of 30, an entry saved 30.5 days ago is expired, but one saved exactly
            // 30 days ago is not.
            return (DateTime.Now.Subtract(ResultDate).TotalDays > AddressCacheExpirationDays);
        }
    }
}
