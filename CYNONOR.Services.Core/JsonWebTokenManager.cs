using System;
using System.Collections.Generic;
using JWT;
using CYNONOR.Services.Core;
using CYNONOR.Services.Core.Model;

namespace CYNONOR.Services.Core
{
    
    /// <summary>
    /// This is a helper class that provides a static interface for handling our json
    /// web token library. JWTs are used for authentication and authorization by the API.
    /// </summary>
    public static class JsonWebTokenManager
    {
        private const string SECRET_KEY = "YOUR_JWT_SECRET_KEY";

        #region Public Methods

        /// <summary>
        /// This encodes our claim object as a json web token string
        /// </summary>
        /// <param name="Claims"></param>
        /// <returns></returns>
        public static string Encode(IDictionary<string, object> Claims)
        {
            // Both encoding and decoding use the same key with HS256, so changing the key
            // invalidates every token already issued.
            string token = JWT.JsonWebToken.Encode(Claims, SECRET_KEY, JwtHashAlgorithm.HS256);

            return token;
        }
        public static string EncodeToken(SecurityToken Token)
        {
            var tokenClaims = new Dictionary<string, object>();
            // The claim names written here must match the keys read back in DecodeToken, or
            // decoding throws a missing-key exception.
            tokenClaims.Add("Permissions", Token.Permissions);
            tokenClaims.Add("User", Token.User);
            tokenClaims.Add("Expiration", Token.Expiration);

            return Encode(tokenClaims);
        }
        /// <summary>
        /// This is used to decode a json web token string into a dictionary of 
        /// claims
        /// </summary>
        /// <param name="TokenString"></param>
        /// <returns></returns>
        public static IDictionary<string, object> Decode(string TokenString)
        {
            // Passing true makes the library verify the signature; if the payload is not a JSON
            // object, the cast gives null.
            IDictionary<string, object> token = JWT.JsonWebToken.DecodeToObject(TokenString, SECRET_KEY, true) as IDictionary<string, object>;
            return token;
        }
        /// <summary>
        /// Decode and return a security token
        /// </summary>
        /// <param name="TokenString"></param>
        /// <returns></returns>
        public static SecurityToken DecodeToken(string TokenString)
        {
            var tokenClaims = Decode(TokenString);
            var securityToken = new SecurityToken()
            {
                Permissions = tokenClaims["Permissions"].ToString(),
                User = tokenClaims["User"].ToString(),
                Expiration = (DateTime)tokenClaims["Expiration"]
            };

            return securityToken;
        } 
        #endregion
    }
}
