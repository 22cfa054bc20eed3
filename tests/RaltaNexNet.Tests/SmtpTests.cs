using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading.Tasks;
using RaltaNex.Net;
using Xunit;

namespace RaltaNex.Net.Tests
{
	public class SmtpTests
	{
		// Answers one SMTP session on 127.0.0.1; returns the envelope and the DATA lines with dot-stuffing undone.
		static Task<List<string>> Receiver(TcpListener listener)
		{
			return Task.Run(() =>
			{
				var got = new List<string>();
				using (var client = listener.AcceptTcpClient())
				using (var stream = client.GetStream())
				{
					var reader = new StreamReader(stream, Encoding.Default);
					Reply(stream, "220 ready");
					string line;
					while ((line = reader.ReadLine()) != null)
					{
						string cmd = line.ToUpperInvariant();
						if (cmd.StartsWith("DATA"))
						{
							Reply(stream, "354 go on");
							while ((line = reader.ReadLine()) != ".")
								got.Add(line.StartsWith(".") ? line.Substring(1) : line);
							Reply(stream, "250 queued");
						}
						else if (cmd.StartsWith("QUIT"))
						{
							Reply(stream, "221 bye");
							break;
						}
						else
						{
							if (cmd.StartsWith("MAIL") || cmd.StartsWith("RCPT"))
								got.Add(line);
							Reply(stream, "250 ok");
						}
					}
				}
				return got;
			});
		}

		static void Reply(Stream stream, string text)
		{
			byte[] b = Encoding.ASCII.GetBytes(text + "\r\n");
			stream.Write(b, 0, b.Length);
		}

		[Fact]
		public async Task SendMail_DeliversHeadersAndWholeBody()
		{
			var listener = new TcpListener(IPAddress.Loopback, 0);
			listener.Start();
			var received = Receiver(listener);
			var text = new StringBuilder(".5 cup sugar\r\n.\r\n");
			for (int i = 0; i < 600; i++)
				text.Append("Crème brûlée ½ tasse, ligne " + i + "\r\n");
			text.Append("..end");
			Assert.True(text.Length > 10240);

			var smtp = new Smtp();
			smtp.PortNumber = ((IPEndPoint)listener.LocalEndpoint).Port;
			Assert.Equal(0, smtp.Connect("127.0.0.1"));
			Assert.Equal(0, smtp.SendMail("to@example.org", "from@example.org", "Pancakes", text.ToString()));
			Assert.Equal(0, smtp.Disconnect());
			List<string> lines = await received;
			listener.Stop();

			Assert.Equal("MAIL FROM: from@example.org", lines[0]);
			Assert.Equal("RCPT TO: to@example.org", lines[1]);
			int blank = lines.IndexOf("");
			var headers = lines.Skip(2).Take(blank - 2).ToList();
			Assert.Contains("From: \"\"<from@example.org>", headers);
			Assert.Contains("To: to@example.org", headers);
			Assert.Contains("Subject: Pancakes", headers);
			string body = string.Join("\r\n", lines.Skip(blank + 1));
			Assert.Equal(text.ToString(), body.TrimEnd('\r', '\n'));
		}

		[Fact]
		public void Connect_NothingListening_ReturnsConnectionFailed()
		{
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
