/*
 * Holds a token's user, expiry and permissions, parsing the permission string once when it is
 * assigned so permission checks are simple lookups.
 */
using System;
using System.Linq;

namespace CYNONOR.Services.Core.Model
{
    public class SecurityToken
    {
        private string _permissions;
        private string[] _permissionList;

        #region Public Properties

        public string User { get; set; }
        public DateTime Expiration { get; set; }
        /// <summary>
        /// This holds a comma-delimited string of permissions.
        /// </summary>
        public string Permissions
        {
            get
            {
                return _permissions;
            }
            set
            {
                // Spaces are removed before splitting on commas, so "read, write" becomes
                // "read,write" and then the list ["read","write"].
                _permissions = value.Replace(" ", "");
                _permissionList = _permissions.Split(',');
            }
        } 
        #endregion

        #region Public Methods

        public bool HasPermission(string Permission)
        {
            // Matches a parsed entry exactly, including case.
            return _permissionList.Contains(Permission);
        }
        public bool IsExpired()
        {
            // Compares with local time, so a token whose expiry equals the current moment already
            // counts as expired.
            return this.Expiration <= DateTime.Now;
        } 
        #endregion
    }
}
