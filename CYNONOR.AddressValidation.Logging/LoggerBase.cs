/*
 * Shared support for the monthly CSV logs. GetLogFile resolves a log path under the configured
 * folder and creates the file with the subclass's header row when it is new. The other helpers
 * quote CSV fields and find an IP address to record. The subclasses shown call GetLogFile and
 * GetIPAddress from their constructors.
 */
using System;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.ServiceModel;
using System.ServiceModel.Channels;
using System.Web;
using System.Web.Hosting;
using CYNONOR.AddressValidation.Base;

namespace CYNONOR.AddressValidation.Logging
{
	public abstract class LoggerBase
	{
		private static readonly Object _lock = new Object();

		/// <summary>
		/// Called only when GetLogFile creates a new file, so the subclass writes its header row
		/// here.
		/// </summary>
		protected abstract void InitializeFile( StreamWriter Stream );

		protected String GetLogFile( String FilePrefix )
		{
			var logFolder = AddressValidationConfig.GetSetting( "LogFolder" );

			// A relative folder is resolved against the web application's physical path when
			// hosted, and otherwise against the process's current directory.
			if( !Path.IsPathRooted( logFolder ) )
			{
				if( !String.IsNullOrEmpty( HostingEnvironment.ApplicationPhysicalPath ) )
				{
					logFolder = Path.Combine( HostingEnvironment.ApplicationPhysicalPath, logFolder );
				}
				else
				{
					logFolder = Path.Combine( Environment.CurrentDirectory, logFolder );
				}
			}
			if( !Directory.Exists( logFolder ) )
			{
				Directory.CreateDirectory( logFolder );
			}

			String logFile;

			// A missing setting converts to false. A value other than true or false, in any case,
			// throws.
			if( Convert.ToBoolean( AddressValidationConfig.GetSetting( "MachineSpecificLogFile" ) ) )
			{
				// Names take the form Prefix_MACHINE_yyyyMM.csv or Prefix_yyyyMM.csv, so both end
				// with the month suffix that IsThisMonths checks.
				logFile = String.Format( FilePrefix + "_{0}_{1:yyyyMM}.csv", Environment.MachineName, DateTime.Now );
			}
			else
			{
				logFile = String.Format( FilePrefix + "_{0:yyyyMM}.csv", DateTime.Now );
			}

			logFile = Path.Combine( logFolder, logFile );

			// The lock joins the existence check and the creation, so two threads cannot both
			// create the file and write the header twice.
			lock( _lock )
			{
				if( !File.Exists( logFile ) )
				{
					using( var f = File.CreateText( logFile ) )
					{
						InitializeFile( f );
					}
				}
			}

			return logFile;
		}

		/// <summary>
		/// True while the path is this month's log file, so that a path kept by a logger rolls over
		/// with the month.
		/// </summary>
		protected static Boolean IsThisMonths( String LogFile )
		{
			return LogFile != null && LogFile.EndsWith( String.Format( "_{0:yyyyMM}.csv", DateTime.Now ) );
		}

		/// <summary>
		/// A value for a quoted CSV field: its quotes are doubled, so that the row keeps its columns.
		/// </summary>
		protected static String CsvField( String Value )
		{
			return ( Value ?? String.Empty ).Replace( "\"", "\"\"" );
		}

		protected String GetIPAddress()
		{
			// Under a WCF call, the caller's remote address is returned.
			if( OperationContext.Current != null )
			{
				return ( OperationContext.Current.IncomingMessageProperties[RemoteEndpointMessageProperty.Name] as RemoteEndpointMessageProperty ).Address;
			}
			var ip = String.Empty;

			// Otherwise the last IPv4 address of the local host wins, and the result stays empty
			// if it has none.
			foreach( var ad in Dns.GetHostEntry( Dns.GetHostName() ).AddressList )
			{
				if( ad.AddressFamily == AddressFamily.InterNetwork )
				{
					ip = ad.ToString();
				}
			}
			return ip;
		}

		public LoggerBase()
		{
		}
	}
}
