/*
 * Builds the WCF binding and endpoint address used to reach the Bing Maps SOAP services. The
 * binding is a custom one that stacks binary message encoding over plain HTTP, and the endpoint is
 * an absolute URI read from configuration. A caller combines both to create a service client, as
 * the Bing route adapter does.
 */
using System;
using System.Net;
using System.ServiceModel;
using System.ServiceModel.Channels;
using CYNONOR.AddressValidation.Base;

namespace CYNONOR.AddressValidation.Adapters
{
    public class BingMapsBindingHelper
    {
        public CustomBinding GetCustomBinding()
        {
            // Reader quotas cap nesting depth, string length, array length and bytes per read
            // while a reply is decoded, so a reply that exceeds any of them fails during decoding.
            BinaryMessageEncodingBindingElement encodingElement = new BinaryMessageEncodingBindingElement()
            {
                MaxReadPoolSize = 64,
                MaxWritePoolSize = 16,
                MaxSessionSize = 2048,
                MessageVersion = MessageVersion.Default,
                ReaderQuotas =
                {
                    MaxDepth = 32,
                    MaxStringContentLength = 8192,
                    MaxArrayLength = 16384,
                    MaxBytesPerRead = 4096,
                    MaxNameTableCharCount = 16384
                }
            };

            // Buffered transfer requires MaxBufferSize to equal MaxReceivedMessageSize, so both
            // are 0x10000 and must change together; a larger reply is rejected.
            HttpTransportBindingElement transportElement = new HttpTransportBindingElement()
            {
                ManualAddressing = false,
                MaxBufferPoolSize = 0x80000,
                MaxReceivedMessageSize = 0x10000,
                AllowCookies = false,
                AuthenticationScheme = AuthenticationSchemes.Anonymous,
                BypassProxyOnLocal = false,
                HostNameComparisonMode = HostNameComparisonMode.StrongWildcard,
                KeepAliveEnabled = true,
                MaxBufferSize = 0x10000,
                ProxyAuthenticationScheme = AuthenticationSchemes.Anonymous,
                Realm = string.Empty,
                TransferMode = TransferMode.Buffered,
                UnsafeConnectionNtlmAuthentication = false,
                UseDefaultWebProxy = true
            };

            // The order matters: the encoding element comes first, and the transport element must
            // be last in a custom binding.
            return new CustomBinding(new BindingElementCollection
				{
					encodingElement,
					transportElement
				});
        }

        public EndpointAddress GetEndPoint(string UrlConfigKey)
        {
            // The setting must hold an absolute URI; a relative or malformed value makes the Uri
            // constructor throw.
            return new EndpointAddress(new Uri(AddressValidationConfig.GetSetting(UrlConfigKey), UriKind.Absolute));
        }
    }
}
