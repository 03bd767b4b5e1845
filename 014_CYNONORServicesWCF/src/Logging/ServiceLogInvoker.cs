using System;
using System.Diagnostics;
using System.Net;
using System.Reflection;
using System.ServiceModel.Dispatcher;
using CYNONOR.Data.EntityFramework.UnitOfWork;
using CYNONOR.Logging;
using CYNONOR.Services.Core.Logging;
using CYNONOR.Services.Core.Model;
using CYNONOR.Services.WCF.Security;
using CYNONOR.Web;
using StructureMap;

namespace CYNONOR.Services.WCF.Logging
{
    /// <summary>
    /// Writes a Log.Service row for each call that the app-code check let through and that succeeds,
    /// then hands the row to the operation's custom logger. An exception from the operation is reported through ILoggingService and
    /// returned as a fault: a ClientException's message with 400, anything else with 500.
    /// </summary>
    internal class ServiceLogInvoker : IOperationInvoker
    {
        private readonly IOperationInvoker _inner;
        private readonly int _serviceID;
        private readonly string _operationName;
        private readonly CustomLoggerAttribute _customLogger;

        public ServiceLogInvoker(IOperationInvoker Inner, int ServiceID, string OperationName, MethodInfo ServiceMethod)
        {
            _inner = Inner;
            _serviceID = ServiceID;
            _operationName = OperationName;
            _customLogger = ServiceMethod.GetCustomAttribute<CustomLoggerAttribute>();
        }

        public object Invoke(object instance, object[] inputs, out object[] outputs)
        {
            var timer = Stopwatch.StartNew();
            object returnValue;
            try
            {
                returnValue = _inner.Invoke(instance, inputs, out outputs);
            }
            catch (Exception error)
            {
                // Mono's invoker hands on the operation's exception wrapped.
                var ex = (error as TargetInvocationException)?.InnerException ?? error;
                ObjectFactory.GetInstance<ILoggingService>().Error(ex.Message, ex);
                if (ex is ClientException)
                {
                    return OperationInvokers.Refuse(HttpStatusCode.BadRequest, ex.Message, out outputs);
                }
                return OperationInvokers.Refuse(HttpStatusCode.InternalServerError, "The service could not complete the request.", out outputs);
            }
            timer.Stop();
            var applicationID = AppCodeCheckInvoker.CurrentApplicationID;
            if (applicationID == null)
            {
                return returnValue;
            }

            var client = ObjectFactory.GetInstance<IClientEnvironment>();
            var log = new ServiceLog
            {
                ServiceID = _serviceID,
                ApplicationID = applicationID.Value,
                ServiceOperation = _operationName,
                ElapsedTimeMs = (int)timer.ElapsedMilliseconds,
                Referrer = client.Referrer,
                UserAgent = client.UserAgent,
                IPAddress = client.IPAddress,
                HostName = client.HostName
            };
            using (var uow = ObjectFactory.GetInstance<IUnitOfWorkFactory>().Create("ServiceContext"))
            {
                uow.Add(log);
                uow.SaveChanges();
            }

            if (_customLogger != null)
            {
                var logger = (IServiceLogger)ObjectFactory.GetInstance(_customLogger.LoggerType);
                logger.Log(log.ServiceLogID, inputs, outputs, returnValue);
            }
            return returnValue;
        }

        public object[] AllocateInputs() => _inner.AllocateInputs();

        public IAsyncResult InvokeBegin(object instance, object[] inputs, AsyncCallback callback, object state) => throw new NotSupportedException();

        public object InvokeEnd(object instance, out object[] outputs, IAsyncResult result) => throw new NotSupportedException();

        public bool IsSynchronous => true;
    }
}
