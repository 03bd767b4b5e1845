// Facade for the old static JWT.JsonWebToken API, which the served JWT 3.0.1 no longer has: it
// hands each call on to JWT 3.0.1's encoder and decoder.
using System.Collections.Generic;
using JWT.Algorithms;
using JWT.Serializers;

namespace JWT
{
    public static class JsonWebToken
    {
        static readonly IJsonSerializer _serializer = new JsonNetSerializer();
        static readonly IBase64UrlEncoder _urlEncoder = new JwtBase64UrlEncoder();

        public static string Encode(object payload, string key, JwtHashAlgorithm algorithm)
        {
            var encoder = new JwtEncoder(new HMACSHAAlgorithmFactory().Create(algorithm), _serializer, _urlEncoder);
            return encoder.Encode(payload, key);
        }

        /// <summary>Verifies the signature when verify is true; throws SignatureVerificationException when it fails.</summary>
        public static object DecodeToObject(string token, string key, bool verify = true)
        {
            var decoder = new JwtDecoder(_serializer, new JwtValidator(_serializer, new UtcDateTimeProvider()), _urlEncoder);
            return decoder.DecodeToObject<Dictionary<string, object>>(token, key, verify);
        }
    }
}
