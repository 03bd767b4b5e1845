using System;
using System.IO;

namespace CYNONOR.AddressValidation.Logging
{
	/// <summary>
	/// Logs postal code checks to a separate monthly file with its own header and lock.
	/// </summary>
	public class ZipLogger : LoggerBase
	{
		private static readonly Object _lock = new Object();
		private static String _logFile;
		private readonly String _ipAddress;

		protected override void InitializeFile( StreamWriter Stream )
		{
			Stream.WriteLine( "Date,MelissaVersion,InputZips,BadZips,DupeZips,GoodZips,IPAddress" );
		}

		public void Log( String Version, String InputZipCodes, String BadZipCodes, String DupeZipCodes, String GoodZipCodes )
		{
			// Every field is quoted, its quotes doubled, so comma-separated code lists stay inside a
			// single column.
			var line = String.Format( "\"{0}\",\"{1}\",\"{2}\",\"{3}\",\"{4}\",\"{5}\",\"{6}\"",
				DateTime.Now, CsvField( Version ), CsvField( InputZipCodes ), CsvField( BadZipCodes ), CsvField( DupeZipCodes ), CsvField( GoodZipCodes ), _ipAddress );

			lock( _lock )
			{
				using( var f = new StreamWriter( _logFile, true ) )
				{
					f.WriteLine( line );
				}
			}
		}

		public ZipLogger()
		{
			// The path is resolved once a month and reused by every later instance.
			if( !IsThisMonths( _logFile ) )
			{
				_logFile = GetLogFile( "ZipCodeValidationLog" );
			}

			_ipAddress = GetIPAddress();
		}
	}
}
