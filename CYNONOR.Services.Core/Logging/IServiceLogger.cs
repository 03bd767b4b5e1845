/*
 * Contract for recording a service call's inputs, outputs and return value.
 */
using System;

namespace CYNONOR.Services.Core.Logging
{
    public interface IServiceLogger
    {
        void Log(Int32 ServiceLogID, object[] Inputs, object[] Outputs, object ReturnValue);
    }
}
