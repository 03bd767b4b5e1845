using System;
using System.Configuration;
using CYNONOR.Logging.Elmah.Config;
using Elmah;

namespace CYNONOR.Logging.Elmah
{
    /// <summary>
    /// Raises exceptions through ELMAH, inside or outside a web request.
    /// </summary>
    public class ElmahErrorSignaler : IElmahErrorSignaler
    {
        private static System.Web.HttpApplication httpApplication;
        private static ErrorFilterConsole errorFilter;

        public void RaiseError(Exception Exception)
        {
            // Inside a request the current context's signal is used, so the request's own modules
            // and filters apply.
            if (System.Web.HttpContext.Current != null)
            {
                ErrorSignal.FromCurrentContext().Raise(Exception);
            }
            else
            {
                // Setup runs once per process; concurrent first calls are not serialized here and
                // may both run it.
                if (httpApplication == null) InitNoContext();
                ErrorSignal.Get(httpApplication).Raise(Exception);
            }
        }

        private static void InitNoContext()
        {
            var elmahConfig = ConfigurationManager.GetSection("elmahModules") as ElmahModuleConfiguration;
            httpApplication = new System.Web.HttpApplication();
            errorFilter = new ErrorFilterConsole();
            errorFilter.Init(httpApplication);
            // Throws if the "elmahModules" section is missing, since the cast then yields null.
            foreach (ElmahModuleElement moduleConfig in elmahConfig.Modules)
            {
                var elmahModule = (System.Web.IHttpModule)Activator.CreateInstance(moduleConfig.Type);
                elmahModule.Init(httpApplication);
                // Each configured type must implement both IHttpModule and IExceptionFiltering, or
                // these casts throw.
                errorFilter.HookFiltering((IExceptionFiltering)elmahModule);
            }
        }

        #region Private Classes

        class ErrorFilterConsole : ErrorFilterModule
        {
            public void HookFiltering(IExceptionFiltering module)
            {
                module.Filtering += new ExceptionFilterEventHandler(base.OnErrorModuleFiltering);
            }
        }

        #endregion
    }
}
