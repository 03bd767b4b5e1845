using System;

namespace CYNONOR.Services.WCF.Logging
{
    /// <summary>
    /// Names the IServiceLogger (taken from the container) that logs an operation's inputs,
    /// outputs and return value against its Log.Service row.
    /// </summary>
    [AttributeUsage(AttributeTargets.Method)]
    public class CustomLoggerAttribute : Attribute
    {
        public Type LoggerType { get; private set; }

        public CustomLoggerAttribute(Type LoggerType)
        {
            this.LoggerType = LoggerType;
        }
    }
}
