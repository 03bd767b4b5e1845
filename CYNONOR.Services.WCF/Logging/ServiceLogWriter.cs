/*
 * Called by ServiceOperationInvoker after an operation succeeds; the client details come from
 * IClientEnvironment, and ServiceClientEnvironment reads them from the current WCF operation, so
 * this runs only inside a request.
 */
using CYNONOR.Data.EntityFramework.UnitOfWork;
using CYNONOR.Services.Core.Logging;
using CYNONOR.Services.Core.Model;
using CYNONOR.Web;
using StructureMap;

namespace CYNONOR.Services.WCF.Logging
{
    internal static class ServiceLogWriter
    {
        /// <summary>
        /// Writes the call's Log.Service row, then hands the new row's ServiceLogID with the call's
        /// inputs, outputs and return value to the operation's custom logger, if it has one.
        /// </summary>
        public static void Write(int ServiceID, int? ApplicationID, string OperationName, int ElapsedTimeMs,
            CustomLoggerAttribute CustomLogger, object[] Inputs, object[] Outputs, object ReturnValue)
        {
            var client = ObjectFactory.GetInstance<IClientEnvironment>();
            var log = new ServiceLog
            {
                ServiceID = ServiceID,
                ApplicationID = ApplicationID.GetValueOrDefault(),
                ServiceOperation = OperationName,
                ElapsedTimeMs = ElapsedTimeMs,
                Referrer = client.Referrer,
                UserAgent = client.UserAgent,
                IPAddress = client.IPAddress,
                HostName = client.HostName
            };
            // The row is saved and its unit of work disposed before the custom logger runs, so the
            // logger is handed log.ServiceLogID as it stands after SaveChanges.
            using (var uow = ObjectFactory.GetInstance<IUnitOfWorkFactory>().Create("ServiceContext"))
            {
                uow.Add(log);
                uow.SaveChanges();
            }

            if (CustomLogger != null)
            {
                // The type is resolved from the container and must implement IServiceLogger or the
                // cast throws; any exception here or in the save reaches ServiceOperationInvoker's
                // catch, which answers 500 unless it is a ClientException.
                var logger = (IServiceLogger)ObjectFactory.GetInstance(CustomLogger.LoggerType);
                logger.Log(log.ServiceLogID, Inputs, Outputs, ReturnValue);
            }
        }
    }
}
