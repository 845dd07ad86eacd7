using Microsoft.VisualBasic;
using System;
using Microsoft.VisualBasic.CompilerServices;

namespace REMOTESERVER
{
	[StandardModule]
	internal sealed class MainModule
	{
		public static bool NetPresent = false;
		public static string LocalIP = "";
		public static int CommTimeout = 30000;

		public static string GetLocalIP()
		{
			if (NetPresent) return LocalIP;
			TimedOutLocalIP();
			if (NetPresent) return LocalIP;

			return "127.0.0.1";
		}

		private static void TimedOutLocalIP()
		{
			System.Threading.Thread LocalIPThread = new System.Threading.Thread(LocalIPThreadSub);
			LocalIPThread.Priority = System.Threading.ThreadPriority.Highest;
			LocalIPThread.Start();
			System.Threading.Thread.Sleep(1200);
			LocalIPThread.Abort();
		}

		private static void LocalIPThreadSub()
		{
			try
			{
				LocalIP = System.Net.Dns.GetHostEntry("").AddressList[0].ToString();
				NetPresent = true;
			}
			catch (Exception ex)
			{
				Exception exception = ex;
			}
		}

		public static double receiveBufferLength(ref System.Net.Sockets.Socket remClient)
		{
			byte[] buffer = new byte[8];

			remClient.SetSocketOption(System.Net.Sockets.SocketOptionLevel.Socket, System.Net.Sockets.SocketOptionName.ReceiveTimeout, CommTimeout);
			remClient.Receive(buffer, 0, buffer.Length, System.Net.Sockets.SocketFlags.None);
			return GetLength(buffer);
		}

		public static double GetLength(byte[] Bytes)
		{
			if (Bytes is object)
			{
				int ByteLength = Bytes.Length;
				int I;
				double xOut = 0d;
				int loopTo = ByteLength - 1;
				for (I = 0; I <= loopTo; I++)
				{
					double Factor = Math.Pow(256d, ByteLength - 1 - I);
					double Val = Bytes[I] * Factor;
					xOut += Val;
				}
				return xOut;
			}
			else
			{
				throw new ArgumentException("The Bytes array cannot be null");
			}
		}


	}
}
