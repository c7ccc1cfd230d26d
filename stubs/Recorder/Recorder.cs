// Stand-in for the outside programs that Tits starts and that are not in this suite: GVVC.exe and
// RenameAll.exe (beside Tits.exe) and the text editor %ProgramFiles%\Hidemaru\Hidemaru.exe.
// The build copies this one program under those three names; each start appends its command line
// (the program's file name and its arguments) as one line to Recorder.log beside itself.
using System;
using System.IO;
using System.Linq;

static class Recorder
{
    static void Main(string[] args)
    {
        // Tits names the editor with Windows separators (%ProgramFiles%\Hidemaru\Hidemaru.exe), which
        // Mono hands on as they are.
        string exe = Environment.GetCommandLineArgs()[0].Replace('\\', '/');
        string line = string.Join(" ", new[] { Path.GetFileName(exe) }.Concat(args.Select(a => a.IndexOf(' ') >= 0 ? "\"" + a + "\"" : a)));
        File.AppendAllText(Path.Combine(Path.GetDirectoryName(Path.GetFullPath(exe)), "Recorder.log"), line + Environment.NewLine);
    }
}
