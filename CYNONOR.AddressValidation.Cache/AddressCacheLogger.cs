using System;
using System.IO;
using System.Web;
using System.Security.Principal;
using CYNONOR.AddressValidation.Base;
using CYNONOR.AddressValidation.Logging;

namespace CYNONOR.AddressValidation.Cache
{
    /// <summary>
    /// Appends CSV rows to one log file shared by every instance in the process.
    /// </summary>
    public class AddressCacheLogger : LoggerBase
    {
        static readonly object _lock = new object();
        static string _logFile;
        
        protected override void InitializeFile(StreamWriter Stream)
        {
            // One column for each of the four values that Log writes.
            Stream.WriteLine("Date,Severity,Message,Exception");
        }

        public void Log(string Severity, string Message, string Exception)
        {
            string MessageText = string.Format("\"{0}\",\"{1}\",\"{2}\",\"{3}\"", DateTime.Now, CsvField(Severity), CsvField(Message), CsvField(Exception));

            // The lock is static so instances never interleave writes; the file is reopened in
            // append mode per entry.
            lock (_lock)
            {
                using (StreamWriter Stream = new StreamWriter(_logFile, true))
                {
                    Stream.WriteLine(MessageText);
                }
            }
        }

        public AddressCacheLogger()
        {
            // The file path is resolved once a month, and reused by all later instances.
            if (!IsThisMonths(_logFile))
            {
                _logFile = GetLogFile("AddressCacheLog");
            }
        }
    }
}
