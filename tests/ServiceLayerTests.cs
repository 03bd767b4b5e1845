/*
 * Tests the WCF service layer end to end by hosting a small echo service over HTTP on a free
 * loopback port and calling it with WebClient. xUnit makes a fresh instance for each test, so the
 * constructor rebuilds the global StructureMap container, registers an in-memory unit of work, an
 * error recorder and the echo command, and then opens the host. Dispose closes that host again.
 * Results are checked through the HTTP status, the rows the service adds to the in-memory store,
 * and static fields that the echo command, custom logger and error recorder set. Those statics and
 * ObjectFactory are shared by every test, so the tests must run one at a time.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using System.Runtime.Serialization;
using System.ServiceModel;
using System.ServiceModel.Web;
using CYNONOR.Data.EntityFramework.UnitOfWork;
using CYNONOR.Logging;
using CYNONOR.Services.Core;
using CYNONOR.Services.Core.Commands;
using CYNONOR.Services.Core.Logging;
using CYNONOR.Services.Core.Model;
using CYNONOR.Services.WCF;
using CYNONOR.Services.WCF.Container;
using CYNONOR.Services.WCF.Logging;
using CYNONOR.Services.WCF.Security;
using CYNONOR.Web;
using StructureMap;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace Geography.Tests
{
    public class ServiceLayerTests : IDisposable
    {
        static readonly Guid ActiveCode = Guid.NewGuid(), InactiveCode = Guid.NewGuid();
        readonly MemoryUnitOfWorkFactory _data = new MemoryUnitOfWorkFactory();
        readonly ServiceHost _host;
        readonly string _url;

        public ServiceLayerTests()
        {
            _data.Rows.Add(new Application { ApplicationID = 5, AppCode = ActiveCode, IsActive = true });
            _data.Rows.Add(new Application { ApplicationID = 6, AppCode = InactiveCode, IsActive = false });
            // Initialize comes first and Configure second, so these registrations override the
            // ones from ServicesRegistry for the same types.
            ObjectFactory.Initialize(x => x.AddRegistry(new ServicesRegistry()));
            ObjectFactory.Configure(x =>
            {
                // The test and the service use this same instance, so the test can read the rows
                // the service adds.
                x.For<IUnitOfWorkFactory>().Use(_data);
                x.For<ILoggingService>().Use(new ErrorRecorder());
                x.For<IClientEnvironment>().Use<ServiceClientEnvironment>();
                // The command the processor resolves for Process<string, string> in EchoService.
                x.For<ICommand<string, string>>().Use<EchoCommand>();
            });
            // A new port for each test, because each test opens its own host.
            _url = $"http://127.0.0.1:{FreePort()}/";
            // Hands the container to the host, so EchoService's ICommandProcessor is taken from
            // the registrations above.
            _host = new StructureMapServiceHost(ObjectFactory.Container, typeof(EchoService), new Uri(_url));
            _host.Open();
        }

        public void Dispose() => _host.Close();

        [Fact]
        public void A_call_with_an_active_app_code_runs_and_writes_its_service_log_row_and_custom_log()
        {
            // The code is sent in upper case, and the call is still expected to succeed.
            var (status, body) = Call("echo/hello", ActiveCode.ToString().ToUpper());

            Assert.Equal(HttpStatusCode.OK, status);
            Assert.Contains("hello!", body);
            var log = Assert.Single(_data.Rows.OfType<ServiceLog>());
            // The expected values come from different places: 99 from the ServiceID attribute, 5
            // from the seeded active application, "Echo" from the method name, the user agent from
            // Call, and the loopback address the client used.
            Assert.Equal((99, 5, "Echo", "test-agent", "127.0.0.1"), (log.ServiceID, log.ApplicationID, log.ServiceOperation, log.UserAgent, log.IPAddress));
            // The custom logger must receive the ID of the same log row, along with the first
            // input and the return value.
            Assert.Equal((log.ServiceLogID, "hello", "hello!"), EchoLogger.Last);
        }

        [Theory]
        [InlineData(null)]
        [InlineData("not-a-guid")]
        [InlineData("inactive")]
        [InlineData("unknown")]
        public void A_call_without_an_active_app_code_is_refused_with_401_and_runs_nothing(string appCode)
        {
            // Turns the placeholder words into real header values: "inactive" becomes the seeded
            // inactive code and "unknown" becomes a fresh GUID. Null means Call sends no appcode
            // header at all.
            appCode = appCode == "inactive" ? InactiveCode.ToString() : appCode == "unknown" ? Guid.NewGuid().ToString() : appCode;
            // Runs is static and other tests change it, so it is reset before the call.
            EchoCommand.Runs = 0;

            var (status, _) = Call("echo/hello", appCode);

            Assert.Equal(HttpStatusCode.Unauthorized, status);
            Assert.Equal(0, EchoCommand.Runs);
            Assert.Empty(_data.Rows.OfType<ServiceLog>());
        }

        [Fact]
        public void A_body_without_a_required_member_is_refused_with_400_and_runs_nothing()
        {
            EchoCommand.Runs = 0;

            // "{}" has no Text member, and EchoRequest marks Text as required, so the request
            // fails before any command runs.
            var (status, _) = Call("echo", ActiveCode.ToString(), "{}");

            Assert.Equal(HttpStatusCode.BadRequest, status);
            Assert.Equal(0, EchoCommand.Runs);
            Assert.Empty(_data.Rows.OfType<ServiceLog>());
            // The same route succeeds once Text is present, which shows the 400 came from the
            // missing member.
            Assert.Equal(HttpStatusCode.OK, Call("echo", ActiveCode.ToString(), "{\"Text\":\"hi\"}").Item1);
        }

        [Fact]
        public void A_refused_command_returns_its_message_with_400_and_is_reported()
        {
            // The path segment "refuse" makes EchoCommand.CanExecute return false.
            var (status, body) = Call("echo/refuse", ActiveCode.ToString());

            Assert.Equal(HttpStatusCode.BadRequest, status);
            // On an error, Call returns the status description, so the message is expected in that
            // description.
            Assert.Contains("The String cannot be processed.", body);
            Assert.Contains("The String cannot be processed.", ErrorRecorder.Last);
        }

        [Fact]
        public void Any_other_exception_returns_500_without_its_message()
        {
            // The path segment "crash" makes Execute throw with the message "secret".
            var (status, body) = Call("echo/crash", ActiveCode.ToString());

            Assert.Equal(HttpStatusCode.InternalServerError, status);
            Assert.DoesNotContain("secret", body);
            Assert.Contains("secret", ErrorRecorder.Last);
        }

        [Fact]
        public void A_json_web_token_round_trips_and_a_tampered_one_is_refused()
        {
            var expiration = new DateTime(2030, 1, 2, 3, 4, 5);
            var token = JsonWebTokenManager.EncodeToken(new SecurityToken { User = "ann", Permissions = "read, write", Expiration = expiration });

            var decoded = JsonWebTokenManager.DecodeToken(token);

            Assert.Equal(("ann", expiration), (decoded.User, decoded.Expiration));
            Assert.True(decoded.HasPermission("write"));
            // Replaces the last two characters with "xx" and expects Decode to throw on the
            // changed token.
            Assert.ThrowsAny<Exception>(() => JsonWebTokenManager.Decode(token.Substring(0, token.Length - 2) + "xx"));
        }

        (HttpStatusCode, string) Call(string path, string appCode, string body = null)
        {
            using (var client = new WebClient())
            {
                client.Headers[HttpRequestHeader.UserAgent] = "test-agent";
                // With a null code the header is left out, which is the null case of the 401
                // theory.
                if (appCode != null) client.Headers["appcode"] = appCode;
                client.Headers[HttpRequestHeader.ContentType] = "application/json";
                try
                {
                    // With no body the call is a GET; with a body, UploadString POSTs it. Any
                    // success is reported as OK, because WebClient throws for error statuses.
                    return (HttpStatusCode.OK, body == null ? client.DownloadString(_url + path) : client.UploadString(_url + path, body));
                }
                catch (WebException ex) when (ex.Response is HttpWebResponse response)
                {
                    // Returns the status description, not the response body.
                    return (response.StatusCode, response.StatusDescription);
                }
            }
        }

        static int FreePort()
        {
            // Port 0 lets the operating system pick a free port.
            var listener = new System.Net.Sockets.TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            var port = ((IPEndPoint)listener.LocalEndpoint).Port;
            // Stops the listener to release the port so the service host can bind to it.
            listener.Stop();
            return port;
        }

        [ServiceContract]
        public interface IEchoService
        {
            /// <summary>
            /// A GET whose last path segment becomes text, as in "echo/hello".
            /// </summary>
            [OperationContract, WebGet(UriTemplate = "echo/{text}")]
            string Echo(string text);

            /// <summary>
            /// WebInvoke defaults to POST, and the body is read as JSON into EchoRequest.
            /// </summary>
            [OperationContract, WebInvoke(UriTemplate = "echo", RequestFormat = WebMessageFormat.Json)]
            string EchoBody(EchoRequest request);
        }

        [DataContract]
        public class EchoRequest
        {
            /// <summary>
            /// A body without Text fails to deserialize, so the service method is never called.
            /// </summary>
            [DataMember(IsRequired = true)]
            public string Text { get; set; }
        }

        /// <summary>
        /// ServiceID 99 is written into each log row. AppCodeCheck is what refuses calls without an
        /// active appcode header with 401.
        /// </summary>
        [ServiceID(99), AppCodeCheck]
        public class EchoService : IEchoService
        {
            readonly ICommandProcessor _processor;
            public EchoService(ICommandProcessor processor) { _processor = processor; }

            /// <summary>
            /// Only Echo gets the custom logger. EchoBody calls write no EchoLogger entry.
            /// </summary>
            [CustomLogger(typeof(EchoLogger))]
            public string Echo(string text) => _processor.Process<string, string>(text);

            public string EchoBody(EchoRequest request) => _processor.Process<string, string>(request.Text);
        }

        public class EchoCommand : ICommand<string, string>
        {
            public static int Runs;
            public bool CanExecute(string Input) => Input != "refuse";
            /// <summary>
            /// Runs is counted before "crash" throws, so the crash test runs the command once. Any
            /// other input comes back with "!" added, so "hello" becomes "hello!".
            /// </summary>
            public string Execute(string Input) { Runs++; return Input == "crash" ? throw new InvalidOperationException("secret") : Input + "!"; }
        }

        public class EchoLogger : IServiceLogger
        {
            public static (int, object, object) Last;
            /// <summary>
            /// Keeps only the first input and the return value, which is enough for the
            /// one-argument Echo.
            /// </summary>
            public void Log(int ServiceLogID, object[] Inputs, object[] Outputs, object ReturnValue) => Last = (ServiceLogID, Inputs[0], ReturnValue);
        }

        class ErrorRecorder : ILoggingService
        {
            public static string Last;
            /// <summary>
            /// Appends the exception's ToString, so the exception message ends up in Last.
            /// </summary>
            public void Error(string Message, Exception Exception) => Last = Message + " " + Exception;
            public void Error(string Message) => Last = Message;
            public void Debug(string Message) { } public void Debug(string Message, Exception Exception) { }
            public void Info(string Message) { } public void Info(string Message, Exception Exception) { } public void Info<T>(T Value) { }
            public void Warn(string Message) { } public void Warn(string Message, Exception Exception) { }
            public void Fatal(string Message) { } public void Fatal(string Message, Exception Exception) { }
        }

        /// <summary>Rows kept in memory; an added ServiceLog gets the next ServiceLogID, as the database's identity does.</summary>
        class MemoryUnitOfWorkFactory : IUnitOfWorkFactory, IUnitOfWork
        {
            /// <summary>
            /// Rows of every entity type share this one list: the seeded applications and the
            /// service's log rows.
            /// </summary>
            public readonly List<object> Rows = new List<object>();
            /// <summary>
            /// Only the "ServiceContext" name is answered; any other name throws, so a service that
            /// asks for another context fails the test.
            /// </summary>
            public IUnitOfWork Create(string Name) => Name == "ServiceContext" ? this : throw new ArgumentException(Name);
            public IQueryable<T> Query<T>() where T : class => Rows.OfType<T>().AsQueryable();
            /// <summary>
            /// The two seeded applications are already in Rows, so the first ServiceLog added in a
            /// test gets ID 1000 + 2 = 1002.
            /// </summary>
            public void Add<T>(T Entity) where T : class { if (Entity is ServiceLog log) log.ServiceLogID = 1000 + Rows.Count; Rows.Add(Entity); }
            /// <summary>
            /// Add already stores the row, so there is nothing left to save.
            /// </summary>
            public void SaveChanges() { }
            public void Dispose() { }
        }
    }
}
