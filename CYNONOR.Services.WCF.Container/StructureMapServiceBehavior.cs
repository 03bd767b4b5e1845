/*
 * Hooks the StructureMap container into WCF dispatch. The host adds a service behavior that, when
 * dispatch is applied, gives every endpoint an instance provider that resolves the service type
 * from the container, and a message inspector that supplies the client's remote endpoint where the
 * host left it out. The host also adds the service class's own IServiceBehavior attributes, such
 * as ServiceIDAttribute and AppCodeCheckAttribute, so they apply their dispatch changes as well.
 */
using System;
using System.Collections.ObjectModel;
using System.Linq;
using System.Net;
using System.ServiceModel;
using System.ServiceModel.Channels;
using System.ServiceModel.Description;
using System.ServiceModel.Dispatcher;
using System.ServiceModel.Web;
using StructureMap;

namespace CYNONOR.Services.WCF.Container
{
    /// <summary>
    /// A web service host whose service instances come from the container, with the behaviors
    /// that the service class carries as attributes (.NET's host adds those itself, Mono's does not).
    /// </summary>
    public class StructureMapServiceHost : WebServiceHost
    {
        public StructureMapServiceHost(IContainer Container, Type ServiceType, params Uri[] BaseAddresses)
            : base(ServiceType, BaseAddresses)
        {
            Description.Behaviors.Add(new StructureMapServiceBehavior(Container));
            // GetCustomAttributes(true) also returns attributes inherited from base classes.
            foreach (var behavior in ServiceType.GetCustomAttributes(true).OfType<IServiceBehavior>())
            {
                // The behaviors collection is keyed by type, and adding a second behavior of a
                // type already present would throw, so a type the base host has already added is
                // skipped.
                if (!Description.Behaviors.Contains(behavior.GetType())) Description.Behaviors.Add(behavior);
            }
        }
    }

    /// <summary>
    /// Makes a service host take its service instances from the container.
    /// </summary>
    public class StructureMapServiceBehavior : IServiceBehavior
    {
        private readonly IContainer _container;

        public StructureMapServiceBehavior(IContainer Container)
        {
            _container = Container;
        }

        public void ApplyDispatchBehavior(ServiceDescription serviceDescription, ServiceHostBase serviceHostBase)
        {
            // ApplyDispatchBehavior runs once the host has built its channel dispatchers, so each
            // endpoint of each dispatcher is reached here.
            foreach (var endpoint in serviceHostBase.ChannelDispatchers.OfType<ChannelDispatcher>().SelectMany(c => c.Endpoints))
            {
                endpoint.DispatchRuntime.InstanceProvider = new StructureMapInstanceProvider(_container, serviceDescription.ServiceType);
                endpoint.DispatchRuntime.MessageInspectors.Add(new RemoteEndpointInspector());
            }
        }

        public void AddBindingParameters(ServiceDescription serviceDescription, ServiceHostBase serviceHostBase, Collection<ServiceEndpoint> endpoints, BindingParameterCollection bindingParameters) { }

        public void Validate(ServiceDescription serviceDescription, ServiceHostBase serviceHostBase) { }
    }

    public class StructureMapInstanceProvider : IInstanceProvider
    {
        private readonly IContainer _container;
        private readonly Type _serviceType;

        public StructureMapInstanceProvider(IContainer Container, Type ServiceType)
        {
            _container = Container;
            _serviceType = ServiceType;
        }

        public object GetInstance(InstanceContext instanceContext)
        {
            return GetInstance(instanceContext, null);
        }

        public object GetInstance(InstanceContext instanceContext, Message message)
        {
            // Each call asks the container for the service type, so the instance's lifetime
            // follows its registration there; ReleaseInstance does nothing, so instances are not
            // disposed by this provider.
            return _container.GetInstance(_serviceType);
        }

        public void ReleaseInstance(InstanceContext instanceContext, object instance) { }
    }

    /// <summary>
    /// Mono's web host gives a request no RemoteEndpointMessageProperty; this adds it from the
    /// listener's request, so that the client's address can be read as on .NET.
    /// </summary>
    public class RemoteEndpointInspector : IDispatchMessageInspector
    {
        public object AfterReceiveRequest(ref Message request, IClientChannel channel, InstanceContext instanceContext)
        {
            // When the host has already set the property, as on .NET, it is left as is.
            if (!request.Properties.ContainsKey(RemoteEndpointMessageProperty.Name))
            {
                // Reaches the HttpListenerContext by reflection, through the request context's
                // Context property and then that object's Source property; if a step is missing or
                // the result is not an HttpListenerContext, the request goes on without the
                // property.
                var listenerContext = Property(Property(OperationContext.Current.RequestContext, "Context"), "Source") as HttpListenerContext;
                var endpoint = listenerContext?.Request.RemoteEndPoint;
                if (endpoint != null)
                {
                    request.Properties[RemoteEndpointMessageProperty.Name] = new RemoteEndpointMessageProperty(endpoint.Address.ToString(), endpoint.Port);
                }
            }
            // No correlation state is needed, since BeforeSendReply does nothing.
            return null;
        }

        public void BeforeSendReply(ref Message reply, object correlationState) { }

        private static object Property(object Source, string Name)
        {
            // Gives null for a null source or one with no public property of that name, so a
            // broken chain ends in null rather than an exception.
            return Source?.GetType().GetProperty(Name)?.GetValue(Source);
        }
    }
}
