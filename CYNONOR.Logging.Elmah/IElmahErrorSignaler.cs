/*
 * Declares one operation for passing an exception on to ELMAH.
 */
using System;

namespace CYNONOR.Logging.Elmah
{
    public interface IElmahErrorSignaler
    {
        void RaiseError(Exception Exception);
    }
}
