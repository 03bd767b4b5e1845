/*
 * Used as an attribute on a service class, it becomes one of the host's service behaviors; when
 * dispatch is applied it sets its number on the ServiceOperationInvoker of every operation,
 * creating those invokers if no other behavior has yet.
 */
using System;
using System.Collections.ObjectModel;
using System.ServiceModel;
using System.ServiceModel.Channels;
using System.ServiceModel.Description;

namespace CYNONOR.Services.WCF
{
    /// <summary>
    /// The service's number in Log.Service: every call of the service is logged there (see
    /// ServiceOperationInvoker).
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
            // Apply reuses an invoker already installed, so this and AppCodeCheckAttribute
            // configure the same invoker whatever order they run in.
            ServiceOperationInvoker.Apply(serviceDescription, serviceHostBase, invoker => invoker.ServiceID = ServiceID);
        }

        public void AddBindingParameters(ServiceDescription serviceDescription, ServiceHostBase serviceHostBase, Collection<ServiceEndpoint> endpoints, BindingParameterCollection bindingParameters) { }

        public void Validate(ServiceDescription serviceDescription, ServiceHostBase serviceHostBase) { }
    }
}
