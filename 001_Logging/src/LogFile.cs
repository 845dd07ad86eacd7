/*
 * Keeps one log file path in a static field and appends timestamped lines to it, echoing each line
 * to the console. Create must run first: it rotates any existing file to a backup, sets the path
 * and writes a start line. Until then WriteLine does nothing. Errors during rotation or writing
 * are caught and discarded.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.IO;

namespace Logging
{
    public static class LogFile
    {
        private static string logFileName = "";

        public static void Create(string fileBase)
        {
            // For example, "app" becomes "app.log", with its backup at "app.log.bak".
            fileBase += ".log";

            // Rename the existing log file if there is one

            try
            {
                if (File.Exists(fileBase))
                {
                    // File.Move throws if the target exists, so an older backup is deleted first.
                    if (File.Exists(fileBase + ".bak"))
                    {
                        File.Delete(fileBase + ".bak");
                    }
                    File.Move(fileBase, fileBase + ".bak");
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                ProjectData.ClearProjectError();
            }

            // This is set even if rotation failed, so writes then append to the existing file.
            logFileName = fileBase;

            // Write some startup stuff

            WriteLine("Log started on " + Strings.Format(DateAndTime.Now, "D"));
        }

        public static void WriteLine(string item)
        {
            if (logFileName.Length > 0)
            {
                try
                {
                    using (StreamWriter writer = new StreamWriter(logFileName, true))
                    {
                        writer.WriteLine(Strings.Format(DateAndTime.Now, "HH:mm:ss ") + item);
                        writer.Close();
                        // The console echo happens only after the file write succeeds.
                        Console.WriteLine(Strings.Format(DateAndTime.Now, "HH:mm:ss ") + item);
                    }

                }
                catch (Exception ex)
                {
                    ProjectData.SetProjectError(ex);
                    ProjectData.ClearProjectError();
                }
            }
        }

        // Same as WriteLine: callers hand it one whole message.
        public static void Write(string item)
        {
            WriteLine(item);
        }

        public static string FileName()
        {
            return logFileName;
        }
    }
}
