// Stand-in for the outside web services that the address adapters and route adapters call (Bing
// Maps, Google, Esri, DOTS Canada, MapPoint): one process on 127.0.0.1. Port 80 carries the REST
// services and the SOAP services at the paths below (the Esri geocoder drops any other port); port
// 8089 is the HTTP proxy through which Google's fixed host name reaches the stand-in.
using System;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.ServiceModel;
using System.ServiceModel.Channels;
using System.Text;
using System.Threading;
using System.Web;
using CYNONOR.AddressValidation.Adapters;
using CYNONOR.AddressValidation.EsriNARouteService;
using CYNONOR.AddressValidation.ServiceObjects;
using Newtonsoft.Json;

namespace WebServicesStandIn;

public static class Program
{
    const string BaseAddress = "http://127.0.0.1/";
    const int ProxyPort = 8089;

    public static void Main()
    {
        Host(typeof(DotsCanada), typeof(DOTSValidateCanadaSoap), new BasicHttpBinding(), "DOTSValidateCanada.asmx");
        Host(typeof(MapPointFind), typeof(IFindService), new BasicHttpBinding(), "Find-30/FindService.asmx");
        Host(typeof(BingRouteService), typeof(CYNONOR.AddressValidation.BingMapsRouteService.IRouteService), new BingMapsBindingHelper().GetCustomBinding(), "webservices/v1/routeservice/routeservice.svc/binary");
        Host(typeof(EsriRouteService), typeof(NAServerPort), new BasicHttpBinding(), "arcgis/services/Route/NAServer");

        // Everything else on port 80 is REST, told apart by the last segment of its path.
        var listener = new HttpListener();
        listener.Prefixes.Add(BaseAddress);
        listener.Start();
        new Thread(() =>
        {
            while (true)
            {
                var context = listener.GetContext();
                ThreadPool.QueueUserWorkItem(_ => Run(() => Reply(context)));
            }
        }) { IsBackground = true }.Start();

        var proxy = new TcpListener(IPAddress.Loopback, ProxyPort);
        proxy.Start();
        Console.WriteLine("Web services stand-in listening at {0} and, as a proxy for Google, at 127.0.0.1:{1}", BaseAddress, ProxyPort);
        while (true)
        {
            var client = proxy.AcceptTcpClient();
            ThreadPool.QueueUserWorkItem(_ => Run(() => Proxy(client)));
        }
    }

    static void Host(Type Service, Type Contract, Binding Binding, string Path)
    {
        // Exact, so that the host listens on 127.0.0.1 alone, beside the REST listener.
        var custom = new CustomBinding(Binding);
        custom.Elements.Find<HttpTransportBindingElement>().HostNameComparisonMode = HostNameComparisonMode.Exact;
        var host = new ServiceHost(Service, new Uri(BaseAddress + Path));
        host.AddServiceEndpoint(Contract, custom, "");
        host.Open();
    }

    /// <summary>A request that fails is written to the console; the stand-in goes on.</summary>
    static void Run(Action Work)
    {
        try { Work(); }
        catch (Exception ex) { Console.WriteLine(ex); }
    }

    static void Reply(HttpListenerContext Context)
    {
        using (var response = Context.Response)
        {
            var (status, body) = RestServices.Answer(Context.Request.Url.Segments[Context.Request.Url.Segments.Length - 1], Context.Request.QueryString);
            var bytes = Encoding.UTF8.GetBytes(JsonConvert.SerializeObject(body));
            response.StatusCode = status;
            // No keep-alive: the listener drops an idle connection after 15 seconds, and a client
            // that sends on it just then gets no answer.
            response.KeepAlive = false;
            response.ContentType = "application/json; charset=utf-8";
            response.OutputStream.Write(bytes, 0, bytes.Length);
        }
    }

    /// <summary>
    /// A proxied request names the whole URL in its request line; only Google's geocode JSON is
    /// answered, any other host gets 502.
    /// </summary>
    static void Proxy(TcpClient Client)
    {
        using (Client)
        {
            var stream = Client.GetStream();
            var reader = new StreamReader(stream, Encoding.ASCII);
            var requestLine = reader.ReadLine()?.Split(' ');
            if (requestLine == null || requestLine.Length < 3)
                return;
            var url = new Uri(requestLine[1]);
            while (!string.IsNullOrEmpty(reader.ReadLine())) { }

            var (status, body) = url.Host == "maps.googleapis.com" && url.AbsolutePath == "/maps/api/geocode/json"
                ? RestServices.Answer("json", HttpUtility.ParseQueryString(url.Query))
                : (502, (object)new { error = "no route to " + url.Host });
            var bytes = Encoding.UTF8.GetBytes(JsonConvert.SerializeObject(body));
            var head = Encoding.ASCII.GetBytes($"HTTP/1.1 {status} {(status == 200 ? "OK" : "Bad Gateway")}\r\nContent-Type: application/json; charset=UTF-8\r\nContent-Length: {bytes.Length}\r\nConnection: close\r\n\r\n");
            stream.Write(head, 0, head.Length);
            stream.Write(bytes, 0, bytes.Length);
        }
    }
}
