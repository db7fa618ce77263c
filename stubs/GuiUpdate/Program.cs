// Stand-in for GuiUpdate.exe, the suite's installer of service packs, patches and hotfixes, which is
// not in the repository. GUICheckUpdate starts it as "GuiUpdate.exe update <update.xml>"; it reads
// the file with GUIUpdate.UpdateParam and records, instead of running them, the packs it was asked
// to install and the programs to restart, in GuiUpdate.log beside update.xml (and on the console).
using System;
using System.IO;
using GUIUpdate;

namespace GuiUpdate
{
    internal static class Program
    {
        private static int Main(string[] args)
        {
            if (args.Length != 2 || args[0] != "update")
            {
                Console.Error.WriteLine("usage: GuiUpdate.exe update <update.xml>");
                return 2;
            }
            UpdateParam param = UpdateParam.Get(args[1]);
            if (param == null)
            {
                Console.Error.WriteLine("not found: " + args[1]);
                return 1;
            }
            using (StreamWriter log = new StreamWriter(Path.Combine(Path.GetDirectoryName(Path.GetFullPath(args[1])), "GuiUpdate.log"), true))
            {
                Record(log, "update " + args[1] + " (" + param.MsgUpdateTitle + ")");
                foreach (string pack in param.ServicePacks ?? new string[0])
                {
                    Record(log, "install " + pack + (File.Exists(pack) ? " (" + new FileInfo(pack).Length + " bytes)" : " (missing)"));
                }
                foreach (AppCommand app in param.RestartApps ?? new AppCommand[0])
                {
                    Record(log, "restart " + app.Filename + " " + app.Arguments);
                }
                Record(log, param.MsgUpdateDone);
            }
            return 0;
        }

        private static void Record(TextWriter log, string line)
        {
            Console.WriteLine(line);
            log.WriteLine(line);
        }
    }
}
