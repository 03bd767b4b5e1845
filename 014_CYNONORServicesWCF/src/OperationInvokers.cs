using System;
using System.Linq;
using System.Net;
using System.Reflection;
using System.ServiceModel;
using System.ServiceModel.Dispatcher;
using System.ServiceModel.Web;

namespace CYNONOR.Services.WCF
{
    internal static class OperationInvokers
    {
        /// <summary>
        /// Replaces the invoker of every operation of the host's endpoints with the one that wrap
        /// builds around it.
        /// </summary>
        public static void Wrap(ServiceHostBase Host, Func<DispatchOperation, IOperationInvoker, IOperationInvoker> wrap)
        {
            foreach (var operation in Host.ChannelDispatchers.OfType<ChannelDispatcher>()
                .SelectMany(c => c.Endpoints).SelectMany(e => e.DispatchRuntime.Operations))
            {
                operation.Invoker = wrap(operation, operation.Invoker);
            }
        }

        /// <summary>
        /// Answers the call with the status and the message as its description, without a result.
        /// (Mono's web host has no WebFaultException, and passes no fault message of its own.)
        /// </summary>
        public static object Refuse(HttpStatusCode Status, string Message, out object[] outputs)
        {
            WebOperationContext.Current.OutgoingResponse.StatusCode = Status;
            WebOperationContext.Current.OutgoingResponse.StatusDescription = Message;
            outputs = new object[0];
            return null;
        }

        /// <summary>
        /// The service class's own method behind a contract operation, where its attributes stand.
        /// </summary>
        public static MethodInfo ServiceMethod(System.ServiceModel.Description.ServiceDescription Service, string OperationName)
        {
            var contractMethod = Service.Endpoints.SelectMany(e => e.Contract.Operations)
                .First(o => o.Name == OperationName).SyncMethod;
            var map = Service.ServiceType.GetInterfaceMap(contractMethod.DeclaringType);
            return map.TargetMethods[Array.IndexOf(map.InterfaceMethods, contractMethod)];
        }
    }
}
