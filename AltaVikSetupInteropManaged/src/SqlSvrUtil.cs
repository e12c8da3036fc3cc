using Microsoft.VisualC;

using System;
using System.Collections;
using System.Configuration;
using System.Net;
using System.Net.Sockets;
using System.Runtime;
using System.Text;

namespace AltaVik.SetupInterop.Managed
{
	/// <summary>
	/// Sealed with no members, so only the default constructor exists.
	/// </summary>
	public sealed class SqlSvrUtil
	{
		/// <summary>
		/// appSettings key, or else environment variable, naming the host whose SQL Browser is asked.
		/// </summary>
		public const string BrowserHostSetting = "WELLERIO_SQL_BROWSER_HOST";

		private const int SqlBrowserPort = 1434;
		private const byte CLNT_UCAST_EX = 0x03;
		private const byte SVR_RESP = 0x05;
		private const int ReceiveTimeoutMilliseconds = 1000;

		/// <summary>
		/// Asks the SQL Browser (SSRP, UDP 1434) of one host for all its instances and returns each
		/// as SERVER\INSTANCE, or SERVER for the default instance MSSQLSERVER. The host comes from
		/// the setting WELLERIO_SQL_BROWSER_HOST (default: this machine); the list is empty when
		/// nothing answers.
		/// </summary>
		public static ArrayList GetSqlServers()
		{
			ArrayList servers = new ArrayList();
			string host = ConfigurationManager.AppSettings[BrowserHostSetting];
			if (host == null || host.Length == 0)
				host = Environment.GetEnvironmentVariable(BrowserHostSetting);
			if (host == null || host.Length == 0)
				host = "localhost";

			IPAddress[] addresses;
			try
			{
				addresses = Dns.GetHostAddresses(host);
			}
			catch (SocketException)
			{
				return servers;
			}

			foreach (IPAddress address in addresses)
			{
				byte[] response = Ask(address);
				if (response != null)
				{
					ParseResponse(response, servers);
					break;
				}
			}
			return servers;
		}

		private static byte[] Ask(IPAddress address)
		{
			try
			{
				using (UdpClient client = new UdpClient(address.AddressFamily))
				{
					client.Client.ReceiveTimeout = ReceiveTimeoutMilliseconds;
					IPEndPoint browser = new IPEndPoint(address, SqlBrowserPort);
					client.Send(new byte[] { CLNT_UCAST_EX }, 1, browser);
					IPEndPoint from = new IPEndPoint(address, 0);
					return client.Receive(ref from);
				}
			}
			catch (SocketException)
			{
				// No answer within the timeout, or nothing listening (ICMP port unreachable).
				return null;
			}
		}

		/// <summary>
		/// SVR_RESP: 0x05, ushort length (little-endian), then records
		/// "ServerName;S;InstanceName;I;IsClustered;No;Version;v;tcp;port;;".
		/// </summary>
		private static void ParseResponse(byte[] response, ArrayList servers)
		{
			if (response.Length < 3 || response[0] != SVR_RESP)
				return;
			int length = Math.Min(response[1] | (response[2] << 8), response.Length - 3);
			string text = Encoding.Default.GetString(response, 3, length);

			foreach (string record in text.Split(new string[] { ";;" }, StringSplitOptions.RemoveEmptyEntries))
			{
				string serverName = null, instanceName = null;
				string[] parts = record.Split(';');
				for (int i = 0; i + 1 < parts.Length; i += 2)
				{
					if (string.Compare(parts[i], "ServerName", true) == 0)
						serverName = parts[i + 1];
					else if (string.Compare(parts[i], "InstanceName", true) == 0)
						instanceName = parts[i + 1];
				}
				if (serverName == null || serverName.Length == 0)
					continue;
				string name = (instanceName == null || instanceName.Length == 0 || string.Compare(instanceName, "MSSQLSERVER", true) == 0)
					? serverName : serverName + "\\" + instanceName;
				if (!servers.Contains(name))
					servers.Add(name);
			}
		}
	}
}
