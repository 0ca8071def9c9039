/*
 * Tests drive Service1's timer against a Python script started on loopback and passed the updates
 * directory. The constructor keeps the registry under a temp root, points DatabasePath at the data
 * directory, copies GarroVel.exe there as the 2.8 update, starts the script and reads its URL.
 * Each test writes settings.ini through StartWith, starts the service, then polls files with
 * Within. Dispose stops the service only if it was started, and kills the script.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Text;
using System.Threading;
using Microsoft.Win32;
using Xunit;

namespace GarroVel.Tests
{
    // Service1's timer against the update site stand-in (stubs/UpdateSite) on loopback.
    // Run with MONO_IOMAP=all: Service1 joins its paths with backslashes.
    public class Service1Tests : IDisposable
    {
        /// <summary>
        /// Exposes the protected OnStart and OnStop so tests can run the service without a service
        /// host.
        /// </summary>
        class Service : Service1
        {
            public void Start() { OnStart(null); }
            public void Halt() { OnStop(); }
        }

        static readonly string Root = Path.Combine(Path.GetTempPath(), "garrovel-tests");
        readonly string data = Path.Combine(Root, "data");
        readonly string download = Path.Combine(Path.GetTempPath(), "obriro_update.exe");
        readonly string update = Path.Combine(Root, "updates", "2.8.exe");
        readonly StringBuilder asked = new StringBuilder();
        readonly Service service = new Service();
        readonly Process site;
        readonly string siteUrl;
        bool started;

        public Service1Tests()
        {
            // Mono keeps HKLM in files: the tests keep theirs apart, set before its first use.
            Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Path.Combine(Root, "registry"));
            string updates = Path.GetDirectoryName(update);
            Directory.CreateDirectory(data);
            Directory.CreateDirectory(updates);
            // The update: a program that Mono starts (GarroVel itself prints a line and ends).
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "GarroVel.exe"), update, true);
            // The download path lies outside Root, so a file left by an earlier run is deleted
            // here and cannot satisfy the polls.
            File.Delete(download);
            Registry.LocalMachine.CreateSubKey(@"Software\ObriRo").SetValue("DatabasePath", data);
            string script = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../../stubs/UpdateSite/update_site.py");
            site = Process.Start(new ProcessStartInfo("python3", "\"" + script + "\" \"" + updates + "\" 0")
                { UseShellExecute = false, RedirectStandardOutput = true, RedirectStandardError = true });
            // Stderr lines arrive on another thread, so they are appended under the same lock the
            // tests take to read them.
            site.ErrorDataReceived += (s, e) => { lock (asked) asked.Append(e.Data); };
            site.BeginErrorReadLine();
            // ReadLine blocks until the script prints its first stdout line, so no test starts
            // before the URL is known.
            siteUrl = site.StandardOutput.ReadLine();
        }

        public void Dispose()
        {
            // InstantUpdateTakesTempuDat never calls StartWith, so there is nothing to halt.
            if (started) service.Halt();
            site.Kill();
        }

        string StartWith(string update)
        {
            string ini = Path.Combine(data, "settings.ini");
            // Each entry starts with CRLF and ends with ";;", the form the later Contains checks
            // expect, e.g. "\r\nVersion=2.7692;;".
            File.WriteAllText(ini, "\r\nUpdate=" + update + ";;\r\nVersion=2.7692;;\r\nUpdSite=" + siteUrl + ";;");
            service.Start();
            started = true;
            return ini;
        }

        // The service writes these files while the test reads them.
        static bool Within(int seconds, Func<bool> done)
        {
            // Polls every 100 ms, so 20 seconds means 200 tries; an IOException from a missing or
            // half-written file counts as not yet done.
            for (int i = 0; i < seconds * 10; i++, Thread.Sleep(100))
                try { if (done()) return true; } catch (IOException) { }
            return false;
        }

        [Fact]
        public void TimerTakesTheSitesNewerVersionAndDownloadsIt()
        {
            string ini = StartWith("RS-1");
            Assert.True(Within(20, () => File.ReadAllText(download) == File.ReadAllText(update)
                && File.ReadAllText(ini).Contains("\r\nVersion=2.8;;")));
        }

        [Fact]
        public void UpdateThatDoesNotStartKeepsTheOldVersion()
        {
            // Plain text is not a runnable program, so once it has been downloaded, the Version
            // line must stay unchanged a second later.
            File.WriteAllText(update, "update 2.8");
            string ini = StartWith("RS-1");
            Assert.True(Within(20, () => File.ReadAllText(download) == "update 2.8"));
            Thread.Sleep(1000);
            Assert.Contains("\r\nVersion=2.7692;;", File.ReadAllText(ini));
        }

        [Fact]
        public void WithUpdateEmptyNothingIsAsked()
        {
            string ini = StartWith("");
            // With an empty Update value, the script's stderr must still be empty after three
            // seconds.
            Thread.Sleep(3000);
            lock (asked) Assert.Equal("", asked.ToString());
            Assert.Contains("\r\nVersion=2.7692;;", File.ReadAllText(ini));
        }

        [Fact]
        public void InstantUpdateTakesTempuDat()
        {
            string tempu = Path.Combine(data, "tempu.dat");
            File.WriteAllText(tempu, "");
            // Called statically without starting the service; tempu.dat must be gone afterwards.
            Service1.CheckInstantUpdate();
            Assert.False(File.Exists(tempu));
        }
    }
}
