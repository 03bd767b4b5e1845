/*
 * Implements the logging service by turning every level into an ELMAH error through the injected
 * signaler. Debug, Info, Warn and Fatal each forward to the matching Error overload, so all levels
 * are recorded the same way.
 */
using System;

namespace CYNONOR.Logging.Elmah
{
    public class ElmahLoggingService : ILoggingService
    {
        private readonly IElmahErrorSignaler _elmahErrorSignaler;

        public void Debug(string Message)
        {
            Error(Message);
        }

        public void Debug(string Message, Exception Exception)
        {
            Error(Message, Exception);
        }

        public void Error(string Message)
        {
            // A message-only call is wrapped in a new Exception that carries the message, because
            // the signaler accepts only exceptions.
            this._elmahErrorSignaler.RaiseError(new Exception(Message));
        }

        public void Error(string Message, Exception Exception)
        {
            this._elmahErrorSignaler.RaiseError(Exception);
        }

        public void Info(string Message)
        {
            Error(Message);
        }

        public void Info(string Message, Exception Exception)
        {
            Error(Message, Exception);
        }

        public void Info<T>(T Value)
        {
            // Convert.ToString turns the value into text, which is then logged as an error
            // message.
            Error(Convert.ToString(Value));
        }

        public void Warn(string Message)
        {
            Error(Message);
        }

        public void Warn(string Message, Exception Exception)
        {
            Error(Message, Exception);
        }

        public void Fatal(string Message)
        {
            Error(Message);
        }

        public void Fatal(string Message, Exception Exception)
        {
            Error(Message, Exception);
        }

        public ElmahLoggingService(IElmahErrorSignaler ElmahErrorSignaler)
        {
            this._elmahErrorSignaler = ElmahErrorSignaler;
        }
    }
}
