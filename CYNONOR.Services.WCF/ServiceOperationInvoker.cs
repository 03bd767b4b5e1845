using System;
using System.Linq;
using System.Net;
using System.Reflection;
using System.ServiceModel;
using System.ServiceModel.Channels;
using System.ServiceModel.Description;
using System.ServiceModel.Dispatcher;
using System.ServiceModel.Web;
using CYNONOR.Logging;
using CYNONOR.Services.Core.Model;
using CYNONOR.Services.WCF.Logging;
using CYNONOR.Services.WCF.Security;
using StructureMap;

namespace CYNONOR.Services.WCF
{
    /// <summary>
    /// Runs each operation of a service the way its attributes ask: the app-code check first
    /// (AppCodeCheckAttribute), then the operation, then its Log.Service row (ServiceIDAttribute).
    /// A request that the formatter cannot read is answered with 400 and runs nothing.
    /// An exception is reported through ILoggingService and answered with 400 and its message for a
    /// ClientException, 500 for anything else.
    /// </summary>
    internal class ServiceOperationInvoker : IOperationInvoker
    {
        private readonly IOperationInvoker _inner;
        private readonly string _operationName;
        private readonly MethodInfo _serviceMethod;
        private const string UnreadableRequest = "UnreadableRequest";

        public bool CheckAppCode { get; set; }
        public int? ServiceID { get; set; }

        private ServiceOperationInvoker(IOperationInvoker Inner, string OperationName, MethodInfo ServiceMethod)
        {
            _inner = Inner;
            _operationName = OperationName;
            _serviceMethod = ServiceMethod;
        }

        /// <summary>
        /// Gives each operation of the host's endpoints one such invoker, and lets configure set it up.
        /// </summary>
        public static void Apply(ServiceDescription Service, ServiceHostBase Host, Action<ServiceOperationInvoker> configure)
        {
            foreach (var operation in Host.ChannelDispatchers.OfType<ChannelDispatcher>()
                .SelectMany(c => c.Endpoints).SelectMany(e => e.DispatchRuntime.Operations))
            {
                if (!(operation.Invoker is ServiceOperationInvoker invoker))
                {
                    invoker = new ServiceOperationInvoker(operation.Invoker, operation.Name, ServiceMethod(Service, operation.Name));
                    operation.Invoker = invoker;
                    // The web behavior sets the formatter after the service's behaviors.
                    operation.Parent.ChannelDispatcher.Opening += (sender, e) => operation.Formatter = new RequestFormatter(operation.Formatter);
                }
                configure(invoker);
            }
        }

        public object Invoke(object instance, object[] inputs, out object[] outputs)
        {
            object returnValue;
            int? applicationID = null;
            var timer = System.Diagnostics.Stopwatch.StartNew();
            try
            {
                if (OperationContext.Current.IncomingMessageProperties.ContainsKey(UnreadableRequest))
                {
                    return Refuse(HttpStatusCode.BadRequest, "The request could not be read.", out outputs);
                }
                if (CheckAppCode)
                {
                    applicationID = AppCodeCheckAttribute.FindApplicationID();
                    if (applicationID == null)
                    {
                        return Refuse(HttpStatusCode.Unauthorized, "A valid AppCode header is required.", out outputs);
                    }
                }
                returnValue = _inner.Invoke(instance, inputs, out outputs);
                timer.Stop();
                if (ServiceID != null)
                {
                    ServiceLogWriter.Write(ServiceID.Value, applicationID, _operationName, (int)timer.ElapsedMilliseconds,
                        _serviceMethod.GetCustomAttribute<CustomLoggerAttribute>(), inputs, outputs, returnValue);
                }
            }
            catch (Exception error)
            {
                // Mono's invoker hands on the operation's exception wrapped.
                var ex = (error as TargetInvocationException)?.InnerException ?? error;
                ObjectFactory.GetInstance<ILoggingService>().Error(ex.Message, ex);
                if (ex is ClientException)
                {
                    return Refuse(HttpStatusCode.BadRequest, ex.Message, out outputs);
                }
                return Refuse(HttpStatusCode.InternalServerError, "The service could not complete the request.", out outputs);
            }
            return returnValue;
        }

        /// <summary>
        /// Answers the call with the status and the message as its description, without a result.
        /// (Mono's web host has no WebFaultException, and passes no fault message of its own.)
        /// </summary>
        private static object Refuse(HttpStatusCode Status, string Message, out object[] outputs)
        {
            WebOperationContext.Current.OutgoingResponse.StatusCode = Status;
            WebOperationContext.Current.OutgoingResponse.StatusDescription = Message;
            outputs = new object[0];
            return null;
        }

        /// <summary>
        /// The service class's own method behind a contract operation, where its attributes stand.
        /// </summary>
        private static MethodInfo ServiceMethod(ServiceDescription Service, string OperationName)
        {
            var contractMethod = Service.Endpoints.SelectMany(e => e.Contract.Operations)
                .First(o => o.Name == OperationName).SyncMethod;
            var map = Service.ServiceType.GetInterfaceMap(contractMethod.DeclaringType);
            return map.TargetMethods[Array.IndexOf(map.InterfaceMethods, contractMethod)];
        }

        /// <summary>
        /// Marks a request that the operation's formatter cannot read (a malformed body, a missing
        /// required member), which Mono's host would otherwise answer with 200 and nothing.
        /// </summary>
        private class RequestFormatter : IDispatchMessageFormatter
        {
            private readonly IDispatchMessageFormatter _inner;

            public RequestFormatter(IDispatchMessageFormatter Inner)
            {
                _inner = Inner;
            }

            public void DeserializeRequest(Message message, object[] parameters)
            {
                try
                {
                    _inner.DeserializeRequest(message, parameters);
                }
                catch (Exception error)
                {
                    OperationContext.Current.IncomingMessageProperties[UnreadableRequest] = error;
                }
            }

            public Message SerializeReply(MessageVersion messageVersion, object[] parameters, object result) => _inner.SerializeReply(messageVersion, parameters, result);
        }

        public object[] AllocateInputs() => _inner.AllocateInputs();

        public IAsyncResult InvokeBegin(object instance, object[] inputs, AsyncCallback callback, object state) => throw new NotSupportedException();

        public object InvokeEnd(object instance, out object[] outputs, IAsyncResult result) => throw new NotSupportedException();

        public bool IsSynchronous => true;
    }
}
