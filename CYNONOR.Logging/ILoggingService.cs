/*
 * Declares a logging contract with five severity levels, each taking a message with or without an
 * exception; Info also accepts a single value of any type.
 */
using System;

namespace CYNONOR.Logging
{
	public interface ILoggingService
	{
		void Debug(string Message);
		void Debug(string Message, Exception Exception);

		void Info(string Message);
		void Info(string Message, Exception Exception);
		void Info<T>(T Value);

		void Warn(string Message);
		void Warn(string Message, Exception Exception);

		void Error(string Message);
		void Error(string Message, Exception Exception);

		void Fatal(string Message);
		void Fatal(string Message, Exception Exception);
	}
}
