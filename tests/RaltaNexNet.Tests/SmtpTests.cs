/*
 * Tests the Smtp client against an in-process SMTP server on a loopback port. Each test starts a
 * Server, connects a client to it, drives Connect and SendMail, then checks the server's Commands
 * and Mails lists. The server's accept task fills those lists while the client calls are running,
 * and the tests read them once the calls have returned. SendMail is only called after Connect has
 * returned 0.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Security;
using System.Net.Sockets;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading.Tasks;
using RaltaNex.Net;
using Xunit;

namespace RaltaNex.Net.Tests
{
	// An SMTP server on 127.0.0.1 that answers its connections one after the other, keeps to the
	// command syntax and records each command line and the DATA lines of each whole mail, with
	// dot-stuffing undone.
	class Server : IDisposable
	{
		/// <summary>
		/// Port 0 makes the system choose a free port, and Port reads back the port it chose after
		/// Start.
		/// </summary>
		public readonly TcpListener Listener = new TcpListener(IPAddress.Loopback, 0);
		public readonly List<string> Commands = new List<string>();
		public readonly List<List<string>> Mails = new List<List<string>>();
		public string Refused;                    // a recipient refused with 550
		public X509Certificate2 Certificate;      // STARTTLS is offered when set

		public Server()
		{
			Listener.Start();
			// Connections are served on a pool thread one at a time. After Dispose stops the
			// listener, AcceptTcpClient throws and the loop returns. An exception inside a session
			// only drops that connection.
			Task.Run(() =>
			{
				while (true)
				{
					TcpClient client;
					try { client = Listener.AcceptTcpClient(); }
					catch { return; }
					using (client)
						try { Session(client.GetStream()); } catch (Exception) { }
				}
			});
		}

		public int Port { get { return ((IPEndPoint)Listener.LocalEndpoint).Port; } }

		public void Dispose() { Listener.Stop(); }

		void Session(Stream stream)
		{
			var reader = new StreamReader(stream, Encoding.Default);
			Reply(stream, "220 ready");
			// An accepted MAIL or RCPT sets inMail and a finished DATA clears it, so a second MAIL
			// before the mail's data gets 503. A refused RCPT leaves inMail as it was.
			bool inMail = false;
			string line;
			while ((line = reader.ReadLine()) != null)
			{
				// Each command line is recorded before it is answered, including the lines after
				// STARTTLS. The DATA lines themselves are not recorded here.
				Commands.Add(line);
				string cmd = line.ToUpperInvariant();
				if (cmd.StartsWith("HELO") || cmd.StartsWith("EHLO"))
				{
					// As many extension lines as a real server sends: more than one 1024-byte read.
					var reply = new StringBuilder();
					// Each extension line is 59 bytes for i under 10 and 60 bytes after that, so
					// 10×59 + 30×60 = 2390 bytes come before the final line.
					for (int i = 0; i < 40; i++)
						reply.Append("250-X-EXTENSION-" + i + " with a long description of what it does\r\n");
					// STARTTLS is offered only while the stream is still plain, so it is not
					// advertised again after the upgrade.
					if (Certificate != null && !(stream is SslStream))
						reply.Append("250-STARTTLS\r\n");
					Reply(stream, reply + "250 HELP");
				}
				else if (cmd == "STARTTLS")
				{
					Reply(stream, "220 go ahead");
					// If the client rejects the certificate, AuthenticateAsServer throws, which
					// ends the session. Otherwise later reads and replies go through the TLS
					// stream.
					var ssl = new SslStream(stream);
					ssl.AuthenticateAsServer(Certificate);
					stream = ssl;
					reader = new StreamReader(ssl, Encoding.Default);
				}
				else if (cmd.StartsWith("MAIL") || cmd.StartsWith("RCPT"))
				{
					// Only the exact form passes this check. For example, "MAIL FROM:<a@b>"
					// passes, while "MAIL FROM: <a@b>" or a line with extra parameters gets 501.
					if (!Regex.IsMatch(line, "^(MAIL FROM|RCPT TO):<[^<> ]+>$", RegexOptions.IgnoreCase))
						Reply(stream, "501 syntax error in parameters");
					else if (cmd.StartsWith("MAIL") && inMail)
						Reply(stream, "503 nested MAIL command");
					else if (Refused != null && line.Contains(Refused))
						Reply(stream, "550 no such user");
					else
					{
						inMail = true;
						Reply(stream, "250 ok");
					}
				}
				else if (cmd == "DATA")
				{
					Reply(stream, "354 go on");
					var mail = new List<string>();
					// A leading dot is removed from each line, so a line sent as "..5 cup" is
					// stored as ".5 cup". If the connection closes before the lone dot, nothing is
					// recorded.
					while ((line = reader.ReadLine()) != ".")
					{
						if (line == null)
							return;
						mail.Add(line.StartsWith(".") ? line.Substring(1) : line);
					}
					Mails.Add(mail);
					inMail = false;
					Reply(stream, "250 queued");
				}
				else if (cmd == "QUIT")
				{
					Reply(stream, "221 bye");
					return;
				}
				else
					Reply(stream, "502 command not implemented");
			}
		}

		static void Reply(Stream stream, string text)
		{
			// Each reply gets CRLF appended and is sent as ASCII.
			byte[] b = Encoding.ASCII.GetBytes(text + "\r\n");
			stream.Write(b, 0, b.Length);
		}
	}

	public class SmtpTests
	{
		/// <summary>
		/// Fails the test unless Connect returns 0.
		/// </summary>
		static Smtp Connected(Server server)
		{
			var smtp = new Smtp();
			smtp.PortNumber = server.Port;
			Assert.Equal(0, smtp.Connect("127.0.0.1"));
			return smtp;
		}

		[Fact]
		public void SendMail_DeliversHeadersAndWholeBody()
		{
			// The body starts with a line that begins with a dot and then a line holding only a
			// dot, which would end DATA early if not stuffed. It also contains non-ASCII letters
			// and is longer than 10240 characters.
			var text = new StringBuilder(".5 cup sugar\r\n.\r\n");
			for (int i = 0; i < 600; i++)
				text.Append("Crème brûlée ½ tasse, ligne " + i + "\r\n");
			text.Append("..end");
			Assert.True(text.Length > 10240);

			using (var server = new Server())
			{
				var smtp = Connected(server);
				Assert.Equal(0, smtp.SendMail("to@example.org", "from@example.org", "Pancakes", text.ToString()));
				Assert.Equal(0, smtp.Disconnect());

				// Skip(1) passes over the greeting command, so MAIL and RCPT must be the next two
				// commands.
				Assert.Equal(new[] { "MAIL FROM:<from@example.org>", "RCPT TO:<to@example.org>" }, server.Commands.Skip(1).Take(2));
				List<string> lines = Assert.Single(server.Mails);
				// The headers end at the first empty line. The body is rejoined with CRLF and
				// trimmed of trailing line breaks before it is compared with the text that was
				// sent.
				int blank = lines.IndexOf("");
				var headers = lines.Take(blank).ToList();
				Assert.Contains("From: \"\"<from@example.org>", headers);
				Assert.Contains("To: to@example.org", headers);
				Assert.Contains("Subject: Pancakes", headers);
				string body = string.Join("\r\n", lines.Skip(blank + 1));
				Assert.Equal(text.ToString(), body.TrimEnd('\r', '\n'));
			}
		}

		[Fact]
		public void SendMail_AfterARefusedRecipientTheNextMailGoesThrough()
		{
			using (var server = new Server { Refused = "nobody@example.org" })
			{
				var smtp = Connected(server);
				// The refused recipient is expected to give 7. The next mail on the same
				// connection must return 0 and be the only one recorded.
				Assert.Equal(7, smtp.SendMail("nobody@example.org", "from@example.org", "One", "Lost"));
				Assert.Equal(0, smtp.SendMail("to@example.org", "from@example.org", "Two", "Sent"));
				Assert.Equal("Sent", Assert.Single(server.Mails).Last(l => l != ""));
			}
		}

		[Fact]
		public void SendMail_AnAttachmentThatCannotBeReadFailsTheMailAndSendsNothing()
		{
			using (var server = new Server())
			{
				var smtp = Connected(server);
				foreach (string name in new[] { "missing.txt", "missing.jpg" })
				{
					smtp.AttachmentsList.Add(Path.Combine(Path.GetTempPath(), "no-such-folder", name));
					// SendMail runs on a task with a 10-second wait, so a hang fails the test
					// instead of blocking it. The second pass has both unreadable paths in
					// AttachmentsList.
					Task<int> send = Task.Run(() => smtp.SendMail("to@example.org", "from@example.org", "Photo", "See the file"));
					Assert.True(send.Wait(10000), name + ": SendMail did not return");
					Assert.Equal(5, send.Result);
				}
				Assert.Empty(server.Mails);
			}
		}

		[Fact]
		public void SendMail_HtmlIsQuotedPrintableAndItsEmbeddedImageStaysBase64()
		{
			string folder = Path.Combine(Path.GetTempPath(), "smtp-tests-" + Guid.NewGuid().ToString("N"));
			Directory.CreateDirectory(folder);
			byte[] image = { 1, 2, 3, 4, 5, 6, 7, 8, 9, 10 };   // 10 bytes: base64 ends in "=="
			string path = Path.Combine(folder, "pie.png");
			File.WriteAllBytes(path, image);
			using (var server = new Server())
			{
				var smtp = Connected(server);
				smtp.MessageTypeValue = SmtpMessageType.Html;
				// The path as a Windows one, with backslashes (MONO_IOMAP maps them here).
				Assert.Equal(0, smtp.SendMail("to@example.org", "from@example.org", "Pie", "<p align=center>Pie</p><img src=\"" + path.Replace('/', '\\') + "\">"));

				List<string> lines = Assert.Single(server.Mails);
				// In quoted-printable, "=" is written as "=3D", and the image source is replaced
				// by a cid reference to the file name.
				Assert.Contains(lines, l => l.Contains("<p align=3Dcenter>Pie</p><img src=3D\"cid:pie.png\">"));
				Assert.Contains("Content-Type: image/png;name=\"pie.png\"", lines);
				// The test expects the base64 data two lines below the Content-ID line.
				int start = lines.IndexOf("Content-ID: <pie.png>") + 2;
				Assert.Equal(Convert.ToBase64String(image), lines[start]);
			}
			Directory.Delete(folder, true);
		}

		[Fact]
		public void Connect_WithAuthenticationSendsNoCredentialsWithoutATrustedTlsChannel()
		{
			// A self-signed server certificate, made by openssl, which the client must not trust.
			string folder = Path.Combine(Path.GetTempPath(), "smtp-tests-" + Guid.NewGuid().ToString("N"));
			Directory.CreateDirectory(folder);
			// The first command makes a key and a self-signed certificate, and the second packs
			// them into a PFX with an empty password. Standard error is read to the end before
			// WaitForExit so that openssl cannot stall on a full pipe.
			foreach (string arguments in new[] {
				"req -x509 -newkey rsa:2048 -nodes -keyout key.pem -out cert.pem -days 2 -subj /CN=localhost",
				"pkcs12 -export -inkey key.pem -in cert.pem -out cert.pfx -passout pass: -certpbe PBE-SHA1-3DES -keypbe PBE-SHA1-3DES -macalg sha1" })
			{
				var start = new ProcessStartInfo("openssl", arguments) { WorkingDirectory = folder, UseShellExecute = false, RedirectStandardError = true };
				using (Process openssl = Process.Start(start))
				{
					openssl.StandardError.ReadToEnd();
					openssl.WaitForExit();
				}
			}
			var certificate = new X509Certificate2(Path.Combine(folder, "cert.pfx"), "");
			Directory.Delete(folder, true);

			// First a server that offers no STARTTLS, then one whose certificate fails the check.
			foreach (X509Certificate2 offered in new[] { null, certificate })
				using (var server = new Server { Certificate = offered })
				{
					var smtp = new Smtp { PortNumber = server.Port, Authenticationtype = SmtpAuthenticationType.Basic, UserName = "cook", Password = "secret" };
					// In both cases Connect must return 3 and no AUTH line may reach the server.
					// STARTTLS is expected only when a certificate is offered.
					Assert.Equal(3, smtp.Connect("127.0.0.1"));
					Assert.Equal(offered != null, server.Commands.Contains("STARTTLS"));
					Assert.DoesNotContain(server.Commands, c => c.StartsWith("AUTH"));
				}
		}

		[Fact]
		public void Connect_NothingListening_ReturnsConnectionFailed()
		{
			// The listener takes a free port and is stopped at once, leaving a port with nothing
			// listening, so Connect is expected to return 3.
			var listener = new TcpListener(IPAddress.Loopback, 0);
			listener.Start();
			int port = ((IPEndPoint)listener.LocalEndpoint).Port;
			listener.Stop();

			var smtp = new Smtp();
			smtp.PortNumber = port;
			Assert.Equal(3, smtp.Connect("127.0.0.1"));
		}
	}
}
