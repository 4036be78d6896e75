/*
 * Lists the SQL Servers that SQL Server Browser (SSRP, UDP 1434) reports at the address named by
 * the web.config setting SqlBrowserAddress. The server pages bind the list and read names back.
 */
using System;
using System.Collections;
using System.Configuration;
using System.Net;
using System.Net.Sockets;
using System.Text;

namespace NorthwindSQLDeploy.zsValidate.Backend
{
	/// <summary>
	/// Server names ("server" or "server\instance") as the connection strings take them.
	/// </summary>
	public class SQLServerInstances : ArrayList
	{
	}

	public sealed class SqlLocator
	{
		public static SQLServerInstances GetServers()
		{
			SQLServerInstances servers = new SQLServerInstances();
			UdpClient udp = new UdpClient();
			try
			{
				udp.Client.ReceiveTimeout = 2000;
				// 0x03: CLNT_UCAST_EX, the host answers with all its instances in one reply
				udp.Send(new byte[] { 0x03 }, 1, ConfigurationManager.AppSettings["SqlBrowserAddress"], 1434);
				IPEndPoint from = null;
				byte[] reply = udp.Receive(ref from);
				// SVR_RESP: 0x05, length (2 bytes, little endian), "ServerName;X;InstanceName;Y;...;;" per instance
				if (reply.Length < 3 || reply[0] != 0x05)
					return servers;
				string text = Encoding.ASCII.GetString(reply, 3, Math.Min(reply.Length - 3, reply[1] | (reply[2] << 8)));
				foreach (string instance in text.Split(new string[] { ";;" }, StringSplitOptions.RemoveEmptyEntries))
				{
					string[] parts = instance.Split(';');
					string server = "", name = "";
					for (int i = 0; i + 1 < parts.Length; i += 2)
					{
						if (parts[i] == "ServerName") server = parts[i + 1];
						if (parts[i] == "InstanceName") name = parts[i + 1];
					}
					if (server != "")
						servers.Add(name == "" || name.ToUpper() == "MSSQLSERVER" ? server : server + "\\" + name);
				}
			}
			catch (SocketException)
			{
				// nothing answered: no servers
			}
			finally
			{
				udp.Close();
			}
			return servers;
		}
	}
}
