/*
 * Passes exceptions to ELMAH, using the current request's error signal whenever an HTTP context
 * exists. Outside a request, it builds its own HttpApplication once, initializes each configured
 * module on it, and routes their Filtering events through an ErrorFilterModule subclass before
 * raising on that application's signal. This static state is shared by every instance.
 */
using System;
using System.Configuration;
using CYNONOR.Logging.Elmah.Config;
using Elmah;

namespace CYNONOR.Logging.Elmah
{
    public class ElmahErrorSignaler : IElmahErrorSignaler
    {
        private static System.Web.HttpApplication httpApplication;
        private static ErrorFilterConsole errorFilter;
        private static readonly object initLock = new object();

        public void RaiseError(Exception Exception)
        {
            if (System.Web.HttpContext.Current != null)
            {
                ErrorSignal.FromCurrentContext().Raise(Exception);
            }
            else
            {
                // Setup runs once per process, under a lock, until it succeeds.
                lock (initLock)
                {
                    if (httpApplication == null) InitNoContext();
                }
                // This read happens outside the lock, and it depends on httpApplication being
                // assigned only after setup has finished.
                ErrorSignal.Get(httpApplication).Raise(Exception);
            }
        }

        private static void InitNoContext()
        {
            var elmahConfig = ConfigurationManager.GetSection("elmahModules") as ElmahModuleConfiguration;
            var application = new System.Web.HttpApplication();
            errorFilter = new ErrorFilterConsole();
            errorFilter.Init(application);
            foreach (ElmahModuleElement moduleConfig in elmahConfig.Modules)
            {
                // Each configured type needs a parameterless constructor and must implement both
                // IHttpModule and IExceptionFiltering, or these casts throw.
                var elmahModule = (System.Web.IHttpModule)Activator.CreateInstance(moduleConfig.Type);
                elmahModule.Init(application);
                errorFilter.HookFiltering((IExceptionFiltering)elmahModule);
            }
            // Kept only once every module is hooked, so a failed setup runs again on the next call.
            httpApplication = application;
        }

        #region Private Classes

        class ErrorFilterConsole : ErrorFilterModule
        {
            public void HookFiltering(IExceptionFiltering module)
            {
                // Sends each module's Filtering event to the inherited filter handler, so the
                // filter rules also apply to errors raised without a request.
                module.Filtering += new ExceptionFilterEventHandler(base.OnErrorModuleFiltering);
            }
        }

        #endregion
    }
}
