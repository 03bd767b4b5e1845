/*
 * Performs a blocking HTTP GET and returns the whole response body as text.
 */
namespace CYNONOR.AddressValidation
{
    public class HttpService : IHttpService
    {
        public string HttpGet(string url)
        {
            System.Net.HttpWebRequest request = (System.Net.HttpWebRequest)System.Net.HttpWebRequest.Create(url);
            // Gzip-compressed responses are decompressed before they are read.
            request.AutomaticDecompression = System.Net.DecompressionMethods.GZip;

            // GetResponse throws a WebException for error statuses, so only successful bodies
            // reach the reader. Response, stream and reader are disposed in reverse order.
            using (System.Net.HttpWebResponse response = (System.Net.HttpWebResponse)request.GetResponse())
            using (System.IO.Stream stream = response.GetResponseStream())
            using (System.IO.StreamReader reader = new System.IO.StreamReader(stream))
            {
                return reader.ReadToEnd();
            }
        }
    }                 
}
