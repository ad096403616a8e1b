// Stand-in for the SMS/MMS/voice messaging gateway that the 003_LorleDor library
// (LorleDor.Messaging) posts to. It speaks the library's v2 protocol over HTTP on
// 127.0.0.1:<port>, keeps accounts (read from accounts.txt), their credit, the messages sent and
// the replies and delivery reports waiting, and answers from them.
//
//   mono SmsGateway.exe <port> [accounts file]     (default: accounts.txt beside the exe)
//
//   POST /        a v2 request: "m4u", USER=, PASSWORD=, VER=, then a command block and a
//                 lone ".". Commands: MESSAGES (message lines up to "."; none = credit check),
//                 EMAIL=/CONTACT=/NAME= (update details), CHECKREPLY2.0, CONFIRM_RECEIVED,
//                 NEWPASSWORD <pw>.
//                 Reply: "code text", data lines, ".". 100/150 = OK; errors use the library's
//                 codes (1002 bad number, 1003 empty text, 1006 bad new password,
//                 3000 bad user/password, 3002 insufficient credit, 9999 unrecognised).
//   POST /reply   number=<phone>&text=<text>: puts in a reply from that number, answering the
//                 last message sent to it, for the account that sent it.
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Text;

namespace SmsGateway
{
    internal static class Program
    {
        /// <summary>number and text of a url-encoded form ("" when missing).</summary>
        private static Dictionary<string, string> Form(string encoded)
        {
            Dictionary<string, string> form = new Dictionary<string, string> { { "number", "" }, { "text", "" } };
            foreach (string pair in encoded.Split('&'))
            {
                int eq = pair.IndexOf('=');
                if (eq > 0) form[WebUtility.UrlDecode(pair.Substring(0, eq))] = WebUtility.UrlDecode(pair.Substring(eq + 1));
            }
            return form;
        }

        private static int Main(string[] args)
        {
            int port;
            if (args.Length < 1 || !int.TryParse(args[0], out port))
            {
                Console.Error.WriteLine("usage: SmsGateway.exe <port> [accounts file]");
                return 2;
            }
            string dataFile = args.Length > 1 ? args[1] : Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "accounts.txt");
            Gateway gateway = new Gateway(Account.Load(dataFile));

            HttpListener listener = new HttpListener();
            listener.Prefixes.Add(string.Format("http://127.0.0.1:{0}/", port));
            listener.Start();
            Console.WriteLine("SmsGateway stand-in listening on http://127.0.0.1:{0}/ ({1} accounts from {2})", port, gateway.AccountCount, dataFile);

            while (true)
            {
                HttpListenerContext context = listener.GetContext();
                string answer;
                int status = 200;
                try
                {
                    string body;
                    using (StreamReader reader = new StreamReader(context.Request.InputStream, Encoding.UTF8)) body = reader.ReadToEnd();
                    string path = context.Request.Url.AbsolutePath;
                    if (context.Request.HttpMethod == "POST" && path == "/")
                        answer = gateway.Handle(body);
                    else if (context.Request.HttpMethod == "POST" && path == "/reply")
                    {
                        Dictionary<string, string> form = Form(body.Length > 0 ? body : context.Request.Url.Query.TrimStart('?'));
                        answer = gateway.PutReply(form["number"], form["text"]);
                        if (answer == null) { status = 404; answer = "no message was sent to " + form["number"] + "\n"; }
                    }
                    else { status = 404; answer = "not found\n"; }
                    Console.WriteLine("{0} {1} -> {2}", context.Request.HttpMethod, path, answer.Split('\n')[0]);
                }
                catch (Exception ex)
                {
                    status = 500;
                    answer = ex.Message + "\n";
                    Console.WriteLine("error: " + ex);
                }
                byte[] data = Encoding.UTF8.GetBytes(answer);
                context.Response.StatusCode = status;
                context.Response.ContentType = "text/plain; charset=utf-8";
                context.Response.ContentLength64 = data.Length;
                context.Response.OutputStream.Write(data, 0, data.Length);
                context.Response.Close();
            }
        }
    }
}
