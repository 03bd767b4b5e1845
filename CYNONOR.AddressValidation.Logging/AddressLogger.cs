using System;
using System.IO;
using CYNONOR.AddressValidation.Base;

namespace CYNONOR.AddressValidation.Logging
{
	/// <summary>
	/// Appends one CSV line per address result to a monthly log file shared by all instances.
	/// </summary>
	public class AddressLogger : LoggerBase
	{
		private static readonly Object _lock = new Object();
		private static String _logFile;
		private readonly String _ipAddress;

		protected override void InitializeFile( StreamWriter Stream )
		{
			Stream.WriteLine( "ResultProvider,ResultType,Date,Address,City,State,PostalCode,PostalCodeExtended,CountryCode,Latitude,Longitude,IsValid,IPAddress" );
		}

		public void Log( AddressProcessResult Result )
		{
			// Text fields are quoted, their quotes doubled; the provider and result type are written
			// as their integer enum values.
			var line = String.Format( "{0},{1},\"{2}\",\"{3}\",\"{4}\",\"{5}\",\"{6}\",\"{7}\",\"{8}\",{9},{10},{11},\"{12}\"",
				(int)Result.ResultProvider, (int)Result.ResultType, DateTime.Now, CsvField( Result.Address.StreetAddress ), CsvField( Result.Address.City ), CsvField( Result.Address.StateProvince ), CsvField( Result.Address.PostalCode ), CsvField( Result.Address.PostalCodeExtended ), CsvField( Result.Address.CountryCode ), Result.LatLong.Latitude, Result.LatLong.Longitude, Result.Address.IsValid, _ipAddress );

			// The lock is static, so writes from every instance to the shared file are serialized.
			lock( _lock )
			{
				using( var f = new StreamWriter( _logFile, true ) )
				{
					f.WriteLine( line );
				}
			}
		}

		public AddressLogger()
		{
			// The path is resolved once a month and reused by every later instance.
			if( !IsThisMonths( _logFile ) )
			{
				_logFile = GetLogFile( "AddressValidationLog" );
			}
			_ipAddress = GetIPAddress();
		}
	}
}
