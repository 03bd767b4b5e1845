using System;
using System.Collections.ObjectModel;
using System.ServiceModel;
using System.ServiceModel.Channels;
using System.ServiceModel.Description;
using System.ServiceModel.Dispatcher;
using CYNONOR.Services.WCF.Logging;

namespace CYNONOR.Services.WCF
{
    /// <summary>
    /// The service's number in Log.Service. Every call of the service is logged there, and an
    /// exception from an operation is reported and returned as a fault (see ServiceLogInvoker).
    /// </summary>
    [AttributeUsage(AttributeTargets.Class)]
    public class ServiceIDAttribute : Attribute, IServiceBehavior
    {
        public int ServiceID { get; private set; }

        public ServiceIDAttribute(int ServiceID)
        {
            this.ServiceID = ServiceID;
        }

        public void ApplyDispatchBehavior(ServiceDescription serviceDescription, ServiceHostBase serviceHostBase)
        {
            OperationInvokers.Wrap(serviceHostBase, (operation, invoker) => new ServiceLogInvoker(invoker, ServiceID, operation.Name,
                OperationInvokers.ServiceMethod(serviceDescription, operation.Name)));
        }

        public void AddBindingParameters(ServiceDescription serviceDescription, ServiceHostBase serviceHostBase, Collection<ServiceEndpoint> endpoints, BindingParameterCollection bindingParameters) { }

        public void Validate(ServiceDescription serviceDescription, ServiceHostBase serviceHostBase) { }
    }
}
