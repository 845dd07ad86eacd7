// Stand-in for the robot controller, a device that can't be had here. A small console program:
// it listens on 127.0.0.1 on a command port (default 1402) and an event port (default 1403) and
// speaks the controller's line protocol as the program's Communications class uses it:
//   PD id,u1,u2,idx        reads a data id:  <DATA>id,u1,u2,idx,"desc"=value</DATA>
//   PC(id,u1,u2,idx)=value writes a data id
//   COMPILE p, Start p [-switches], Stop p|-a, UNLOAD p  manage a project
// Each reply is the DATA line, then <STATUS>code,"text"</STATUS> on its own line (negative code =
// error). Empty keep-alive lines get no reply. Start values come from dataids.txt beside it.
// While the project Pv_cmd_server runs, it answers the command mailbox as that project does on a
// controller: a command written to 1810 (its arguments in 1811 and 1812 before it) is taken, 1810
// is cleared, and the reply code is left in 1869 and the reply text in 1815 (see Command). One
// robot: its position (3506 of robot 1, "x,y,z,yaw,pitch,roll", whatever unit 2) is changed by the
// commands' moves and by jogging: each trigger (624) written while a jog mode (621) and a speed
// (623) are set moves the selected axis (622) by a tenth of the speed. Power (241) sets the state (234).
// Usage: mono GplController.exe [commandPort [eventPort [dataFile]]]
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;

namespace GplController
{
    static class Program
    {
        static readonly Dictionary<string, string> values = new Dictionary<string, string>();
        static readonly Dictionary<int, string> names = new Dictionary<int, string>();
        static readonly Dictionary<string, bool> projects = new Dictionary<string, bool>(StringComparer.OrdinalIgnoreCase);
        static readonly List<NetworkStream> eventClients = new List<NetworkStream>();
        // Each camera's picture point as getpicture answers it: "camera,robot,x,y,z,yaw,pitch,roll|type,link".
        static readonly Dictionary<string, string> pictures = new Dictionary<string, string>();
        const string Robot = "3506,1,0,0";

        static void Main(string[] args)
        {
            int cmdPort = args.Length > 0 ? int.Parse(args[0]) : 1402;
            int evPort = args.Length > 1 ? int.Parse(args[1]) : 1403;
            string file = args.Length > 2 ? args[2] : Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "dataids.txt");
            foreach (string line in File.ReadAllLines(file))
            {
                if (line.Trim().Length == 0 || line.StartsWith("#")) continue;
                int eq = line.IndexOf('='), q = line.IndexOf('"');
                string[] key = line.Substring(0, q).TrimEnd(',').Split(',');
                names[int.Parse(key[0])] = line.Substring(q + 1, line.LastIndexOf('"', eq) - q - 1);
                values[string.Join(",", key)] = line.Substring(eq + 1);
            }
            var events = new TcpListener(IPAddress.Loopback, evPort);
            events.Start();
            new Thread(() => { while (true) { var c = events.AcceptTcpClient(); lock (eventClients) eventClients.Add(c.GetStream()); } }) { IsBackground = true }.Start();
            var listener = new TcpListener(IPAddress.Loopback, cmdPort);
            listener.Start();
            Console.WriteLine("Controller stand-in listening on 127.0.0.1:" + cmdPort + " (events " + evPort + ")");
            while (true)
            {
                TcpClient client = listener.AcceptTcpClient();
                new Thread(() => Serve(client)) { IsBackground = true }.Start();
            }
        }

        static void Serve(TcpClient client)
        {
            using (client)
            {
                var stream = client.GetStream();
                var reader = new StreamReader(stream, Encoding.ASCII);
                string line;
                try
                {
                    while ((line = reader.ReadLine()) != null)
                    {
                        if (line.Trim().Length == 0) continue;
                        string reply = Execute(line.Trim());
                        byte[] bytes = Encoding.ASCII.GetBytes(reply);
                        stream.Write(bytes, 0, bytes.Length);
                    }
                }
                catch (IOException) { }
            }
        }

        static string Reply(string data, int code, string text)
        {
            return "<DATA>" + data + "</DATA>\r\n<STATUS>" + code + ",\"" + text + "\"</STATUS>\r\n";
        }

        static string Execute(string line)
        {
            string word = line.Split(' ', '(')[0].ToUpperInvariant();
            string rest = line.Substring(word.Length).Trim();
            lock (values)
            {
                switch (word)
                {
                    case "PD":
                        {
                            string key = Key(rest);
                            if (key == null) return Reply("", -1009, "*Invalid data ID*");
                            string value;
                            if (!values.TryGetValue(key, out value)) value = "0";
                            return Reply(key + ",\"" + names[int.Parse(key.Split(',')[0])] + "\"=" + value, 0, "Success");
                        }
                    case "PC":
                        {
                            int close = rest.IndexOf(')');
                            string key = close < 0 || rest.IndexOf('=') != close + 1 ? null : Key(rest.Substring(1, close - 1));
                            if (key == null) return Reply("", -1009, "*Invalid data ID*");
                            values[key] = rest.Substring(close + 2);
                            Written(key);
                            return Reply("", 0, "Success");
                        }
                    case "COMPILE":
                        if (rest.Length == 0) return Reply("", -750, "*Invalid project name*");
                        projects[rest] = false;
                        return Reply("", 0, "Success");
                    case "START":
                        {
                            string name = rest.Split(' ')[0];
                            if (!projects.ContainsKey(name)) return Reply("", -745, "*Project not compiled*");
                            projects[name] = true;
                            Event(name, 1, "Running");
                            return Reply("", 0, "Success");
                        }
                    case "STOP":
                        foreach (string name in new List<string>(projects.Keys))
                        {
                            if (rest == "-a" || string.Equals(name, rest, StringComparison.OrdinalIgnoreCase))
                            {
                                if (projects[name]) Event(name, 2, "Stopped");
                                projects[name] = false;
                                if (rest != "-a") return Reply("", 0, "Success");
                            }
                        }
                        return rest == "-a" ? Reply("", 0, "Success") : Reply("", -746, "*Unknown thread*");
                    case "UNLOAD":
                        if (!projects.Remove(rest)) return Reply("", -747, "*Project not loaded*");
                        return Reply("", 0, "Success");
                    default:
                        return Reply("", -702, "*Unknown command*");
                }
            }
        }

        // "id,u1,u2,idx" of a known data id, or null.
        static string Key(string text)
        {
            string[] parts = text.Split(',');
            int[] n = new int[4];
            if (parts.Length != 4) return null;
            for (int i = 0; i < 4; i++)
                if (!int.TryParse(parts[i].Trim(), out n[i])) return null;
            if (n[0] == 3506) n[2] = 0; // one position, whatever unit 2 asks
            return names.ContainsKey(n[0]) ? string.Join(",", n) : null;
        }

        // A data id's value without the quotes of a string.
        static string Text(string key)
        {
            string value;
            return values.TryGetValue(key, out value) ? value.Trim('"') : "";
        }

        static double[] Position()
        {
            return Text(Robot).Split(',').Select(v => double.Parse(v, CultureInfo.InvariantCulture)).ToArray();
        }

        static string Join(IEnumerable<double> p)
        {
            return string.Join(",", p.Select(v => v.ToString(CultureInfo.InvariantCulture)));
        }

        // What the controller does when a data id is written: the mailbox, jogging and power.
        static void Written(string key)
        {
            bool served;
            if (key == "1810,0,0,0" && Text(key).Length > 0 && projects.TryGetValue("Pv_cmd_server", out served) && served)
            {
                string text;
                int code = Command(Text(key).ToLowerInvariant(), Text("1811,0,0,0"), out text);
                values["1815,0,0,0"] = "\"" + text + "\"";
                values["1869,0,0,0"] = code.ToString();
                values[key] = "\"\"";
            }
            else if (key == "624,0,0,0" && Text("621,0,0,0") != "0" && Text("623,0,0,0") != "0")
            {
                double[] p = Position();
                int axis = int.Parse(Text("622,0,0,0"));
                if (axis >= 1 && axis <= p.Length) p[axis - 1] += double.Parse(Text("623,0,0,0"), CultureInfo.InvariantCulture) / 10;
                values[Robot] = Join(p);
            }
            else if (key == "241,0,0,0")
                values["234,1,0,0"] = Text(key) == "1" ? "20" : "7";
        }

        // A camera's picture point as getpicture answers it; zeros until one is recorded.
        static string Picture(string camera)
        {
            string point;
            return pictures.TryGetValue(camera, out point) ? point : camera + ",1," + Join(new double[6]) + "|0,0";
        }

        // Runs a command of the mailbox with its first argument; returns the reply code (negative = error).
        static int Command(string command, string arg, out string text)
        {
            text = "";
            double[] p = Position();
            string[] move = arg.Split('|');
            switch (command)
            {
                case "getpicture":
                    text = Picture(arg);
                    return 0;
                case "recordpicture":
                    {
                        // camera[,robot,type,link]
                        string[] a = (arg + ",1,0,0").Split(',');
                        pictures[a[0]] = a[0] + "," + a[1] + "," + Join(p) + "|" + a[2] + "," + a[3];
                        return 0;
                    }
                case "movepicture":
                    values[Robot] = string.Join(",", Picture(arg).Split('|')[0].Split(',').Skip(2));
                    return 0;
                case "moveloc":
                case "moveappro":
                    {
                        // robot|x|y|z|yaw|pitch|roll|zclearance; the approach stands zclearance above.
                        if (move.Length < 8) { text = "*Invalid location*"; return -1; }
                        double[] to = move.Skip(1).Select(v => double.Parse(v, CultureInfo.InvariantCulture)).ToArray();
                        if (command == "moveappro") to[2] += to[6];
                        values[Robot] = Join(to.Take(6));
                        return 0;
                    }
                case "retract": // rises 50 mm
                    p[2] += 50;
                    values[Robot] = Join(p);
                    return 0;
                case "free":
                case "comp":
                case "signal":
                case "setbelt":
                case "recbeltstart":
                    return 0;
                default:
                    text = "*Unknown command*";
                    return -702;
            }
        }

        // Sends a thread state event <E>code,thread<STATUS>state,text</STATUS></E> to every event client.
        static void Event(string thread, int state, string text)
        {
            byte[] bytes = Encoding.ASCII.GetBytes("<E>1," + thread + "<STATUS>" + state + "," + text + "</STATUS></E>");
            lock (eventClients)
                foreach (var s in eventClients.ToArray())
                    try { s.Write(bytes, 0, bytes.Length); } catch (IOException) { eventClients.Remove(s); }
        }
    }
}
