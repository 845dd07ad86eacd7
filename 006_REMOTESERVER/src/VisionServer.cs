using System;
using System.Collections;
using Microsoft.VisualBasic.CompilerServices;
using PVCOMM;
using static PVCOMM.VisionServer;

namespace REMOTESERVER
{
	public class VisionServer
	{
		public int pvPort;
		public event ProcessRunEventHandler ProcessRun;
		public delegate void ProcessRunEventHandler(string ProcessName, ref PvResults Results);
		public event ProcessGetResultsEventHandler ProcessGetResults;
		public delegate void ProcessGetResultsEventHandler(string ProcessName, int ResultIndex, PvLocation RobotLoc, ref PvResults Results);
		public event ProcessGetAllResultsEventHandler ProcessGetAllResults;
		public delegate void ProcessGetAllResultsEventHandler(string ProcessName, ref PvResults[] Results);
		public event ProcessGetNumResultsEventHandler ProcessGetNumResults;
		public delegate void ProcessGetNumResultsEventHandler(string ProcessName, ref PvResults Results);
		public event ProcessLoadEventHandler ProcessLoad;
		public delegate void ProcessLoadEventHandler(string ProcessName, ref PvResults Results);
		public event ProcessUnloadEventHandler ProcessUnload;
		public delegate void ProcessUnloadEventHandler(string ProcessName, ref PvResults Results);
		public event RemoteSetCommandEventHandler RemoteSetCommand;
		public delegate void RemoteSetCommandEventHandler(string Command, ref string[] CmdData, ref int Status);
		public event RemoteLoadCommandEventHandler RemoteLoadCommand;
		public delegate void RemoteLoadCommandEventHandler(string Command, ref string[] CmdData, ref int Status);
		public event PropertyQueryEventHandler PropertyQuery;
		public delegate void PropertyQueryEventHandler(PropertyAcess Access, string ToolName, ref string Value, ref int Status);



		public VisionServer(int InstanceIdx)
		{
			pvPort = 1450;
			if (InstanceIdx > 0)
			    pvPort += InstanceIdx;
			pvComm = new ServerClass(pvPort, false);
		}

		public void SetMainForm(System.Windows.Forms.Form MainForm)
		{
			pvComm.MainForm = MainForm;
		}


		public bool TraceLog
		{
			get
			{
				return ServerClass.TraceEnable;
			}
			set
			{
				ServerClass.TraceEnable = value;
			}
		}

		public ArrayList TraceLogRetieve()
		{
			return pvComm.GetTraceBuffer();
		}

		public int TraceClear()
		{
			pvComm.ClearTraceBuffer();
			return default;
		}

		public int StopServer()
		{
			pvComm.StopServer();
			return default;
		}

		// Clean up server object
		public void Dispose(bool disposing)
		{
			if (disposing && pvComm is object)
			{
				pvComm.StopServer();
				pvComm = null;
			}
		}


		private ServerClass _pvComm;

		public virtual ServerClass pvComm
		{
			get
			{
				return _pvComm;
			}

			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				var HandlerC = new ServerClass.ConnectionClosedEventHandler(pvComm_ConnectionClosed);
				var HandlerD = new ServerClass.DiagnosticMessageEventHandler(pvComm_DiagnosticMessage);
				var HandlerI = new ServerClass.IncomingMessageEventHandler(pvComm_IncomingMessage);
				if (_pvComm is object)
				{
					_pvComm.ConnectionClosed -= HandlerC;
					_pvComm.DiagnosticMessage -= HandlerD;
					_pvComm.IncomingMessage -= HandlerI;
				}

				_pvComm = value;
				if (_pvComm is object)
				{
					_pvComm.ConnectionClosed += HandlerC;
					_pvComm.DiagnosticMessage += HandlerD;
					_pvComm.IncomingMessage += HandlerI;
				}
			}
		}

		private void pvComm_IncomingMessage(string Message, string SenderIP, ref string Response)
		{
			string[] Commands;
			string I = "";
			try
			{
				Response = "";

				// add trap for no Message
				if (Message is null)
				{
					return;
				}

				Commands = Message.Split(' ');

				if (Commands is null)
				{
					return;
				}


				if (Commands.Length == 0)
				{
					return;
				}

				switch (Commands[0].ToLower() ?? "")
				{
					case "help":
						{
							string HelpMsg;
							HelpMsg = "";
							HelpMsg += " -- HELP TOPICS --------------------------------\r\n";
							HelpMsg += "help - help on base commands\r\n";
							HelpMsg += "property get system.help - help on system object\r\n";
							HelpMsg += "property get camcal.help - help on camcal object\r\n";
							HelpMsg += "------------------------------------------------\r\n";
							HelpMsg += "run {process name}\r\n";
							HelpMsg += "getresults {ProcessName.Toolname} {index}\r\n";
							HelpMsg += "getallresults {ProcessName.Toolname}\r\n";
							HelpMsg += "getstringresults {ProcessName.ToolName} {index}\r\n";
							HelpMsg += "getnumresults {ProcessName.Toolname}\r\n";
							HelpMsg += "set {position/topmost/displaymode/zoom/layout} {data}\r\n";
							HelpMsg += "property {set/get} {toolname.property}\r\n";
							HelpMsg += "load {layout/project/importproject/image} {file}\r\n";
							pvEncodeResponse(HelpMsg, 0, "", ref Response);
						}

						break;

					case "run":
						{
							var Results = new PvResults();
							if (ProcessRun is object)
							{
								ProcessRun(Commands[1], ref Results);
							}

							pvEncodeResponse(Results.Index.ToString(), Results.Status, "", ref Response);
						}

						break;

					case "getallresults":
						{
							PvResults[] Results = null;
							int i = 0;
							string ProcessName;
							ProcessName = Commands[1];
							if (Commands.Length > 2)
							{
								i = Conversions.ToInteger(Commands[2]);
							}
							else
							{
								i = 0;
							}

							if (ProcessGetAllResults is object)
							{
								ProcessGetAllResults(ProcessName, ref Results);
							}

							var loopTo = Results.Length - 1;
							for (int n = 1, loopTo1 = loopTo; n <= loopTo1; n++)
							{
								I += Results[n].Status + " ";
								I += n + " ";
								I += Results[n].ObjectID + " ";
								I += Results[n].Xpos + " ";
								I += Results[n].Ypos + " ";
								I += Results[n].Zpos + " ";
								I += Results[n].Yaw + " ";
								I += Results[n].Pitch + " ";
								I += Results[n].Roll + " ";
								I += Conversions.ToInteger(Results[n].InsStatus) + " ";
								I += Results[n].InsActual + " ";
								if (Results[n].Info is object)
								{
									I += "(";
									var loopTo2 = Results[n].Info.Length - 1;
									for (int j = 0, loopTo3 = loopTo2; j <= loopTo3; j++)
										I += Results[n].Info[j].ToString() + " ";
									I += ")";
								}

								if (Results[n].srtData is object && Results[n].srtData.Length > 0)
								{
									I += "[" + Results[n].srtData + "]";
								}

								if (n < Results.Length - 1)
								{
									I += "|";
								}
							}

							Response = I + "\n";
						}

						break;
					case "getresults":
						{
							var Results = new PvResults();
							var RobotLoc = new PvLocation();
							int i = 0;
							string ProcessName;
							ProcessName = Commands[1];
							if (Commands.Length > 2)
							{
								i = Conversions.ToInteger(Commands[2]);
							}
							else
							{
								i = 0;
							}

							if (Commands.Length > 3)
							{
								RobotLoc.Xpos = Conversions.ToSingle(Commands[3]);
								RobotLoc.Ypos = Conversions.ToSingle(Commands[4]);
								RobotLoc.Zpos = Conversions.ToSingle(Commands[5]);
								RobotLoc.Yaw = Conversions.ToSingle(Commands[6]);
								RobotLoc.Pitch = Conversions.ToSingle(Commands[7]);
								RobotLoc.Roll = Conversions.ToSingle(Commands[8]);
							}

							if (ProcessGetResults is object)
							{
								ProcessGetResults(ProcessName, i, RobotLoc, ref Results);
							}

							I += Results.Xpos + " ";
							I += Results.Ypos + " ";
							I += Results.Zpos + " ";
							I += Results.Yaw + " ";
							I += Results.Pitch + " ";
							I += Results.Roll + " ";
							I += Results.ObjectID + " ";
							I += Conversions.ToInteger(Results.InsStatus) + " ";
							I += Results.InsActual + " ";
							if (Results.Info is object)
							{
								I += "(";
								var loopTo4 = Results.Info.Length - 1;
								for (int n = 0, loopTo5 = loopTo4; n <= loopTo5; n++)
									I += Results.Info[n].ToString() + " ";
								I += ")";
							}

							pvEncodeResponse(I, Results.Status, "", ref Response);
						}

						break;
					case "getstringresults":
						{
							var Results = new PvResults();
							var RobotLoc = new PvLocation();
							int i = 0;
							string ProcessName;

							ProcessName = Commands[1];
							if (Commands.Length > 2)
							{
								i = Conversions.ToInteger(Commands[2]);
							}
							else
							{
								i = 0;
							}

							if (ProcessGetResults is object)
							{
								ProcessGetResults(ProcessName, i, RobotLoc, ref Results);
							}

							pvEncodeResponse("", Results.Status, Results.srtData, ref Response);
						}

						break;
					case "getnumresults":
						{
							var Results = new PvResults();
							string ProcessName;

							ProcessName = Commands[1];
							if (ProcessGetNumResults is object)
							{
								ProcessGetNumResults(ProcessName, ref Results);
							}

							pvEncodeResponse(Conversions.ToString(Results.Index), Results.Status, "", ref Response);
						}

						break;
					case "set":
						{
							string[] CmdData = null;
							int i;
							int Status = 0;
							if (Commands.Length > 2)
							{
								CmdData = new string[Commands.Length - 3 + 1];
								var loopTo6 = Commands.Length - 3;
								for (i = 0; i <= loopTo6; i++)
								{
									CmdData[i] = Commands[i + 2];
								}
							}

							if (RemoteSetCommand is object)
							{
								RemoteSetCommand(Commands[1], ref CmdData, ref Status);
							}

							pvEncodeResponse(CmdData[0], Status, "", ref Response);
						}

						break;
					case "load":
						{
							string[] CmdData = null;
							int i;
							int Status = 0;
							if (Commands.Length > 2)
							{
								CmdData = new string[Commands.Length - 3 + 1];
								var loopTo7 = Commands.Length - 3;
								for (i = 0; i <= loopTo7; i++)
								{
									CmdData[i] = Commands[i + 2];
								}
							}

							if (RemoteLoadCommand is object)
							{
								RemoteLoadCommand(Commands[1], ref CmdData, ref Status);
							}

							pvEncodeResponse(CmdData[0], Status, "", ref Response);
						}

						break;
					case "property":
						{
							string Value = null;
							int I2;
							int Status = 0;
							string Data;
							Data = "";
							var loopTo8 = Commands.Length - 1;
							for (I2 = 3; I2 <= loopTo8; I2++)
							{
								Data += Commands[I2];
								if (I2 < Commands.Length - 1)
								{
									Data += " ";
								}
							}

							if (Operators.CompareString(Commands[1], "get", false) == 0)
							{
								if (PropertyQuery is object)
								{
									PropertyQuery(PropertyAcess.Query, Commands[2].ToLower(), ref Value, ref Status);
								}

								pvEncodeResponse(Value, Status, "", ref Response);
							}
							else if (Operators.CompareString(Commands[1], "set", false) == 0)
							{
								if (PropertyQuery is object)
								{
									string LowerData = Data.ToLower();
									PropertyQuery(PropertyAcess.Set, Commands[2].ToLower(), ref LowerData, ref Status);
								}

								pvEncodeResponse("", Status, "", ref Response);
							}
						}

						break;

					default:
						{
							pvEncodeResponse("", (int)ErrorCodes.UnknownCommand, "", ref Response);
						}

						break;
				}
			}
			catch (Exception ex)
			{
				Exception e = ex;
				pvEncodeResponse(e.Message, (int)ErrorCodes.MalFormedMsg, "", ref Response);
			}
		}

		private void pvEncodeResponse(string sData, int sCode, string strRes, ref string sResponse)
		{
			ErrorCodes errCode;
			string tmp = "";
			try
			{
				errCode = (ErrorCodes)sCode;
				switch (sCode)
				{
					case 0:
						{
							if (strRes.Length == 0)
							{
								tmp = Conversions.ToString((int)errCode) + " " + sData;
							}
							else
							{
								tmp = Conversions.ToString((int)errCode) + " " + strRes;
							}

							break;
						}

					default:
						{
							tmp = Conversions.ToString((int)errCode) + " " + errCode.ToString();
							break;
						}
				}
			}
			catch (Exception ex)
			{
				Exception e = ex;
				tmp = Conversions.ToString((int)ErrorCodes.EncodeFailed) + " " + e.Message;
			}

			sResponse = tmp + "\n";
		}

		private void pvComm_DiagnosticMessage(string Message)
		{
		}

		private void pvComm_ConnectionClosed()
		{
			string[] cmdData = { "closed" };
			int cmdStatus = 0;
			if (RemoteSetCommand is object)
			{
				RemoteSetCommand("displaymode", ref cmdData, ref cmdStatus);
			}
		}
	}
}
