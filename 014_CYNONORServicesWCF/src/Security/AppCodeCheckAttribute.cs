using System;
using System.Collections.ObjectModel;
using System.Linq;
using System.Net;
using System.ServiceModel;
using System.ServiceModel.Channels;
using System.ServiceModel.Description;
using System.ServiceModel.Dispatcher;
using System.ServiceModel.Web;
using CYNONOR.Data.EntityFramework.UnitOfWork;
using CYNONOR.Services.Core;
using CYNONOR.Services.Core.Model;
using StructureMap;

namespace CYNONOR.Services.WCF.Security
{
    /// <summary>
    /// Every call must carry an "AppCode" header holding the GUID of an active Config.Application
    /// row; any other call is refused with 401 and its operation does not run.
    /// </summary>
    [AttributeUsage(AttributeTargets.Class)]
    public class AppCodeCheckAttribute : Attribute, IServiceBehavior
    {
        public void ApplyDispatchBehavior(ServiceDescription serviceDescription, ServiceHostBase serviceHostBase)
        {
            OperationInvokers.Wrap(serviceHostBase, (operation, invoker) => new AppCodeCheckInvoker(invoker));
        }

        public void AddBindingParameters(ServiceDescription serviceDescription, ServiceHostBase serviceHostBase, Collection<ServiceEndpoint> endpoints, BindingParameterCollection bindingParameters) { }

        public void Validate(ServiceDescription serviceDescription, ServiceHostBase serviceHostBase) { }
    }

    internal class AppCodeCheckInvoker : IOperationInvoker
    {
        private const string ApplicationIDProperty = "AppCodeCheck.ApplicationID";
        private readonly IOperationInvoker _inner;

        public AppCodeCheckInvoker(IOperationInvoker Inner)
        {
            _inner = Inner;
        }

        /// <summary>The ApplicationID that the check found for the current call; null when it refused the call.</summary>
        public static int? CurrentApplicationID
        {
            get { return OperationContext.Current.IncomingMessageProperties.TryGetValue(ApplicationIDProperty, out var id) ? (int?)id : null; }
        }

        public object Invoke(object instance, object[] inputs, out object[] outputs)
        {
            var appCode = WebOperationContext.Current.IncomingRequest.Headers.GetValueByKey_CaseInsensitive("AppCode");
            Application application = null;
            if (Guid.TryParse(appCode, out var code))
            {
                using (var uow = ObjectFactory.GetInstance<IUnitOfWorkFactory>().Create("ServiceContext"))
                {
                    application = uow.Query<Application>().FirstOrDefault(a => a.AppCode == code && a.IsActive);
                }
            }
            if (application == null)
            {
                return OperationInvokers.Refuse(HttpStatusCode.Unauthorized, "A valid AppCode header is required.", out outputs);
            }
            OperationContext.Current.IncomingMessageProperties[ApplicationIDProperty] = application.ApplicationID;
            return _inner.Invoke(instance, inputs, out outputs);
        }

        public object[] AllocateInputs() => _inner.AllocateInputs();

        public IAsyncResult InvokeBegin(object instance, object[] inputs, AsyncCallback callback, object state) => throw new NotSupportedException();

        public object InvokeEnd(object instance, out object[] outputs, IAsyncResult result) => throw new NotSupportedException();

        public bool IsSynchronous => true;
    }
}
