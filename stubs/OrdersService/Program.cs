// Host of the orders web services stand-in (Services.cs): serves the .asmx addresses beside it on http://127.0.0.1:PORT/
// (PORT the first argument, 8090 by default) through Mono's own System.Web, fed from an HttpListener.
using System;
using System.IO;
using System.Linq;
using System.Net;
using System.Threading;
using System.Web;
using System.Web.Hosting;

// Runs in the ASP.NET application domain: one HTTP request through HttpRuntime.
public class Host : MarshalByRefObject
{
	public byte[] Process(string verb, string path, string query, string[][] headers, byte[] body, out int status, out string contentType)
	{
		Request request = new Request(verb, path.TrimStart('/'), query, headers, body);
		HttpRuntime.ProcessRequest(request);
		request.Ended.WaitOne();
		status = request.Status;
		contentType = request.ContentType;
		return request.Output.ToArray();
	}

	public override object InitializeLifetimeService()
	{
		return null;
	}
}

class Request : SimpleWorkerRequest
{
	readonly string _verb;
	readonly string[][] _headers;
	readonly byte[] _body;
	public readonly ManualResetEvent Ended = new ManualResetEvent(false);
	public readonly MemoryStream Output = new MemoryStream();
	public int Status = 200;
	public string ContentType;

	public Request(string verb, string page, string query, string[][] headers, byte[] body) : base(page, query, TextWriter.Null)
	{
		_verb = verb;
		_headers = headers;
		_body = body;
	}

	public override string GetHttpVerbName() { return _verb; }
	public override string GetKnownRequestHeader(int index) { return GetUnknownRequestHeader(GetKnownRequestHeaderName(index)); }
	public override string GetUnknownRequestHeader(string name) { return _headers.Where(h => string.Equals(h[0], name, StringComparison.OrdinalIgnoreCase)).Select(h => h[1]).FirstOrDefault(); }
	public override string[][] GetUnknownRequestHeaders() { return _headers.Where(h => GetKnownRequestHeaderIndex(h[0]) < 0).ToArray(); }
	public override byte[] GetPreloadedEntityBody() { return _body; }
	public override bool IsEntireEntityBodyIsPreloaded() { return true; }
	/// <summary>
	/// The status description ASP.NET gives is ignored, so HttpListener sends its own reason phrase
	/// for the code.
	/// </summary>
	public override void SendStatus(int statusCode, string statusDescription) { Status = statusCode; }
	/// <summary>
	/// Of the known response headers only Content-Type is kept and passed on to the client; any
	/// other header ASP.NET sends is dropped here.
	/// </summary>
	public override void SendKnownResponseHeader(int index, string value) { if (index == HeaderContentType) ContentType = value; }
	public override void SendResponseFromMemory(byte[] data, int length) { Output.Write(data, 0, length); }
	public override void EndOfRequest() { Ended.Set(); }
}

static class Program
{
	static void Main(string[] args)
	{
		int port = args.Length > 0 ? int.Parse(args[0]) : 8090;
		// ASP.NET loads the host's assembly, and finds the service classes, as a .dll in the application's bin folder.
		string root = AppDomain.CurrentDomain.BaseDirectory;
		Directory.CreateDirectory(Path.Combine(root, "bin"));
		File.Copy(typeof(Host).Assembly.Location, Path.Combine(root, "bin", "OrdersService.dll"), true);
		Host host = (Host)ApplicationHost.CreateApplicationHost(typeof(Host), "/", root);

		HttpListener listener = new HttpListener();
		listener.Prefixes.Add("http://127.0.0.1:" + port + "/");
		listener.Start();
		Console.WriteLine("Orders web services stand-in listening on http://127.0.0.1:" + port + "/");
		while (true)
		{
			HttpListenerContext context = listener.GetContext();
			ThreadPool.QueueUserWorkItem(_ => Serve(host, context));
		}
	}

	static void Serve(Host host, HttpListenerContext context)
	{
		HttpListenerRequest request = context.Request;
		using (HttpListenerResponse response = context.Response)
		{
			MemoryStream body = new MemoryStream();
			request.InputStream.CopyTo(body);
			string[][] headers = request.Headers.AllKeys.Select(name => new[] { name, request.Headers[name] }).ToArray();
			int status;
			string contentType;
			byte[] output = host.Process(request.HttpMethod, request.Url.AbsolutePath, request.Url.Query.TrimStart('?'), headers, body.ToArray(), out status, out contentType);
			response.StatusCode = status;
			response.ContentType = contentType;
			response.OutputStream.Write(output, 0, output.Length);
		}
	}
}
