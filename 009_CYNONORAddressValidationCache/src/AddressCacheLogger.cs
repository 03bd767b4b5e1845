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
            // Header names two columns, but each row written by Log holds four: date, severity,
            // message, exception.
            Stream.WriteLine("Date,Message");
        }

        public void Log(string Severity, string Message, string Exception)
        {
            string MessageText = string.Format("\"{0}\",\"{1}\",\"{2}\",\"{3}\"", DateTime.Now, Severity, Message, Exception);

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
            // The file path is resolved once, by the first instance, and reused by all later ones.
            if (string.IsNullOrEmpty(_logFile))
            {
                _logFile = GetLogFile("AddressCacheLog");
            }
        }
    }
}
