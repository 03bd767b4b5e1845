using System;
using System.Collections.ObjectModel;
using System.Linq;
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
            foreach (var behavior in ServiceType.GetCustomAttributes(true).OfType<IServiceBehavior>())
            {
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
            foreach (var endpoint in serviceHostBase.ChannelDispatchers.OfType<ChannelDispatcher>().SelectMany(c => c.Endpoints))
            {
                endpoint.DispatchRuntime.InstanceProvider = new StructureMapInstanceProvider(_container, serviceDescription.ServiceType);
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
            return _container.GetInstance(_serviceType);
        }

        public void ReleaseInstance(InstanceContext instanceContext, object instance) { }
    }
}
