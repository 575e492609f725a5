using System;
using System.Diagnostics;
using System.IO;
using System.Threading;

namespace SyreLix.Tests
{
    /// <summary>
    /// Runs stubs/device.py, the device stand-in, on a linked port for one test.
    /// </summary>
    public sealed class StandIn : IDisposable
    {
        private readonly Process mProcess;

        public StandIn(string link, string arguments = "")
        {
            Link = link;
            var stubs = AppDomain.CurrentDomain.BaseDirectory;
            while (!File.Exists(Path.Combine(stubs, "stubs", "device.py")))
                stubs = Path.GetDirectoryName(stubs);
            mProcess = Process.Start(new ProcessStartInfo("python3",
                "\"" + Path.Combine(stubs, "stubs", "device.py") + "\" --link " + link + " " + arguments)
            { UseShellExecute = false, RedirectStandardInput = true });
            for (var i = 0; i < 100 && !File.Exists(link); i++)
                Thread.Sleep(50);
        }

        public string Link { get; }

        /// <summary>Types a line on the stand-in's standard input (count N, turn N, inputs N).</summary>
        public void Type(string line)
        {
            mProcess.StandardInput.WriteLine(line);
            mProcess.StandardInput.Flush();
        }

        public void Dispose()
        {
            if (!mProcess.HasExited)
                Process.Start("kill", mProcess.Id.ToString()).WaitForExit();
            mProcess.WaitForExit(5000);
        }

        /// <summary>Waits until the condition holds or the time is up.</summary>
        public static bool WaitFor(Func<bool> condition, int milliseconds = 5000)
        {
            var watch = Stopwatch.StartNew();
            while (!condition())
            {
                if (watch.ElapsedMilliseconds > milliseconds)
                    return false;
                Thread.Sleep(20);
            }
            return true;
        }
    }
}
