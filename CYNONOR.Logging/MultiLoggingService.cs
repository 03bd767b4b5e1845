/*
 * Forwards each logging call to every logger in a collection given at construction, passing the
 * same arguments in the collection's enumeration order. Nothing is filtered or buffered here:
 * every method is a plain loop over the one shared field.
 */
using CYNONOR.Logging;
using System;
using System.Collections.Generic;

namespace CYNONOR.Logging
{
	public class MultiLoggingService : ILoggingService
	{
		/// <summary>
		/// Only the reference is stored, so each call enumerates the sequence afresh and sees any
		/// later changes to it.
		/// </summary>
		private IEnumerable<ILoggingService> _loggingServices;

		public void Debug(string Message)
		{
			// If one logger throws, the loop stops and the loggers after it never receive the
			// message.
			foreach (var service in _loggingServices)
			{
				service.Debug(Message);
			}
		}

		public void Debug(string Message, Exception Exception)
		{
			foreach (var service in _loggingServices)
			{
				service.Debug(Message, Exception);
			}
		}

		public void Error(string Message)
		{
			foreach (var service in _loggingServices)
			{
				service.Error(Message);
			}
		}

		public void Error(string Message, Exception Exception)
		{
			foreach (var service in _loggingServices)
			{
				service.Error(Message, Exception);
			}
		}

		public void Info(string Message)
		{
			foreach (var service in _loggingServices)
			{
				service.Info(Message);
			}
		}

		public void Info(string Message, Exception Exception)
		{
			foreach (var service in _loggingServices)
			{
				service.Info(Message, Exception);
			}
		}

		public void Info<T>(T Value)
		{
			foreach (var service in _loggingServices)
			{
				service.Info<T>(Value);
			}
		}

		public void Warn(string Message)
		{
			foreach (var service in _loggingServices)
			{
				service.Warn(Message);
			}
		}

		public void Warn(string Message, Exception Exception)
		{
			foreach (var service in _loggingServices)
			{
				service.Warn(Message, Exception);
			}
		}

		public void Fatal(string Message)
		{
			foreach (var service in _loggingServices)
			{
				service.Fatal(Message);
			}
		}

		public void Fatal(string Message, Exception Exception)
		{
			foreach (var service in _loggingServices)
			{
				service.Fatal(Message, Exception);
			}
		}

		/// <summary>
		/// With an empty sequence every call does nothing. A null sequence is not checked and fails
		/// at the first loop.
		/// </summary>
		public MultiLoggingService(IEnumerable<ILoggingService> LoggingServices)
		{
			this._loggingServices = LoggingServices;
		}
	}
}
