using System;
using System.Collections.ObjectModel;
using System.Linq;
using System.ServiceModel;
using System.ServiceModel.Channels;
using System.ServiceModel.Description;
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
            ServiceOperationInvoker.Apply(serviceDescription, serviceHostBase, invoker => invoker.CheckAppCode = true);
        }

        public void AddBindingParameters(ServiceDescription serviceDescription, ServiceHostBase serviceHostBase, Collection<ServiceEndpoint> endpoints, BindingParameterCollection bindingParameters) { }

        public void Validate(ServiceDescription serviceDescription, ServiceHostBase serviceHostBase) { }

        /// <summary>
        /// The ApplicationID of the active application whose AppCode the current request carries;
        /// null when there is none.
        /// </summary>
        internal static int? FindApplicationID()
        {
            var appCode = WebOperationContext.Current.IncomingRequest.Headers.GetValueByKey_CaseInsensitive("AppCode");
            if (!Guid.TryParse(appCode, out var code))
            {
                return null;
            }
            using (var uow = ObjectFactory.GetInstance<IUnitOfWorkFactory>().Create("ServiceContext"))
            {
                return uow.Query<Application>().Where(a => a.AppCode == code && a.IsActive)
                    .Select(a => (int?)a.ApplicationID).FirstOrDefault();
            }
        }
    }
}
