/*
 * Appends one quoted CSV row per Log call to a monthly log file, recording the address fields, the
 * value from GetIPAddress and the error text. The file path is static and shared by all instances.
 * A static lock serializes writes so that rows from concurrent callers do not interleave.
 */
using System;
using System.IO;

namespace CYNONOR.AddressValidation.Logging
{
    public class BingMapsRetryLogger:LoggerBase
    {
        private static string _logFile;
        private readonly string _ipAddress;
        private static readonly object _lock = new object();

        protected override void InitializeFile(StreamWriter Stream)
        {
            // This header's eight columns must stay in step with the field order written by Log.
            Stream.WriteLine("Date,Address,City,State,PostalCode,CountryCode,IPAddress,Error");
        }

        public void Log(string Address, string City, string StateProvince, string PostalCode, string CountryCode, string Error)
        {
            // Every field is quoted, and all but the timestamp and IP address pass through
            // CsvField; DateTime.Now is formatted with the current culture.
            string line = string.Format("\"{0}\",\"{1}\",\"{2}\",\"{3}\",\"{4}\",\"{5}\",\"{6}\",\"{7}\"", DateTime.Now, CsvField(Address), CsvField(City), CsvField(StateProvince), CsvField(PostalCode), CsvField(CountryCode), this._ipAddress, CsvField(Error));

            lock (_lock)
            {
                // The file is opened in append mode and closed after each row, so no handle stays
                // open between calls.
                using (StreamWriter writer = new StreamWriter(_logFile, true))
                {
                    writer.WriteLine(line);
                }
            }
        }

        public BingMapsRetryLogger()
        {
            // The file path is resolved once a month and kept until the month changes.
            if (!IsThisMonths(_logFile))
            {
                _logFile = GetLogFile("BingMapsRetryLog");
            }

            _ipAddress = GetIPAddress();
        }
    }
}
