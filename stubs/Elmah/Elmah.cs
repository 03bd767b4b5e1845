// Stand-in for ELMAH (not served here): the members that CYNONOR.Logging.Elmah calls, and one
// error-log module (ErrorLogModule) that writes each raised error to a log file unless a filter
// dismisses it.
using System;
using System.IO;
using System.Runtime.CompilerServices;
using System.Web;

namespace Elmah
{
    public delegate void ErrorSignalEventHandler(object sender, ErrorSignalEventArgs args);

    public class ErrorSignalEventArgs : EventArgs
    {
        public ErrorSignalEventArgs(Exception exception) { Exception = exception; }

        public Exception Exception { get; }
    }

    /// <summary>One signal per application; modules listen to it and log what is raised.</summary>
    public sealed class ErrorSignal
    {
        static readonly ConditionalWeakTable<HttpApplication, ErrorSignal> _signals = new ConditionalWeakTable<HttpApplication, ErrorSignal>();

        public event ErrorSignalEventHandler Raised;

        public void Raise(Exception e) => Raised?.Invoke(this, new ErrorSignalEventArgs(e));

        public static ErrorSignal Get(HttpApplication application) => _signals.GetValue(application, a => new ErrorSignal());

        public static ErrorSignal FromCurrentContext() => Get(HttpContext.Current.ApplicationInstance);
    }

    public delegate void ExceptionFilterEventHandler(object sender, ExceptionFilterEventArgs args);

    public class ExceptionFilterEventArgs : EventArgs
    {
        public ExceptionFilterEventArgs(Exception e) { Exception = e; }

        public Exception Exception { get; }
        public bool Dismissed { get; private set; }

        public void Dismiss() => Dismissed = true;
    }

    public interface IExceptionFiltering
    {
        event ExceptionFilterEventHandler Filtering;
    }

    /// <summary>
    /// Filters the errors of the modules hooked to it. With no filter rules configured, as here,
    /// it dismisses nothing; a subclass may dismiss in OnErrorModuleFiltering.
    /// </summary>
    public class ErrorFilterModule : IHttpModule
    {
        public virtual void Init(HttpApplication application) { }

        public virtual void Dispose() { }

        protected virtual void OnErrorModuleFiltering(object sender, ExceptionFilterEventArgs args) { }
    }

    /// <summary>
    /// Writes each error signalled in its application to elmah.log in the application folder,
    /// after its Filtering listeners have had the chance to dismiss it.
    /// </summary>
    public class ErrorLogModule : IHttpModule, IExceptionFiltering
    {
        static readonly object _lock = new object();

        public event ExceptionFilterEventHandler Filtering;

        public static string LogPath => Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "elmah.log");

        public void Init(HttpApplication application) => ErrorSignal.Get(application).Raised += (sender, e) => Log(e.Exception);

        public void Dispose() { }

        void Log(Exception e)
        {
            var args = new ExceptionFilterEventArgs(e);
            Filtering?.Invoke(this, args);
            if (args.Dismissed) return;
            lock (_lock)
            {
                File.AppendAllText(LogPath, $"{DateTime.Now:O}\t{e}{Environment.NewLine}");
            }
        }
    }
}
