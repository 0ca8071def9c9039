/*
 * Runs a timer-driven update check for an installed application. Each tick reads the install
 * folder from the registry and applies any pending local update. It then parses settings.ini for
 * fields written as name=value;; and queries an update site with hex-encoded values. If the reply
 * reports a newer version, it downloads and launches the installer. The timer is static and
 * shared, and each tick sets the next delay itself, so only one check runs at a time.
 */
using System;
using System.ServiceProcess;
using System.IO;
using Microsoft.Win32;
using System.Timers;
using System.Net;
using System.Diagnostics;
namespace GarroVel
{
    public class Service1 : ServiceBase
    {
        /// <summary>
        /// Counts consecutive retries across ticks. It is reset on start and whenever a tick
        /// reaches the 12-hour schedule.
        /// </summary>
        static int max_retries=0;
        private System.ComponentModel.IContainer components;
        public Service1()
        {
            
            InitializeComponent();
           
        }

        /// <summary>
        /// The first check fires one second after start. Later intervals are set by OnTimedEvent.
        /// </summary>
        protected override void OnStart(string[] args)
        {
            max_retries = 0;
            aTimer = new System.Timers.Timer(1000);
            aTimer.Elapsed += new ElapsedEventHandler(OnTimedEvent);
            aTimer.Interval = (1000);
            aTimer.Enabled = true;
        }
        protected override void OnStop()
        {
            aTimer.Enabled = false;
        }
        /// <summary>
        /// Returns the text between the first '=' after fieldName and the next ";;". For
        /// "Update=AB12;;Version=3;;", the call with "Update" gives "AB12". If the name, '=' or
        /// ";;" is missing, it returns "". The name is matched as a plain substring anywhere in the
        /// text.
        /// </summary>
        public static string InputGetFromString(string Input,string fieldName)
        {
            int i;
            int j;
            i = Input.IndexOf(fieldName);
            if (i == -1) return "";
            i = Input.IndexOf("=", i);
            if (i == -1) return "";
            i++;
            j = Input.IndexOf(";;",  i);
            if (j == -1) return "";
            return Input.Substring(i, j - i);
        }
        public static string ToHex(string str)
        {
            if (str == null)
            {
                str = "";
            }

            // Backslashes are doubled last, so the backslashes just added before quotes are
            // doubled as well.
            str = str.Replace("'", "\\'");
            str = str.Replace("\"", "\\\"");
            str = str.Replace("\\", "\\\\");

            // Convert String to Hex
            int i = 0;
            String strBuff = null;
            String HexStr = "";
            for (i = 0; i < str.Length; i++)
            {
                // Each char becomes its code in uppercase hex, and single digits get a leading
                // zero. For example, 'A' (65) gives "41" and a newline (10) gives "0A". Codes
                // above 0xFF produce three or four digits, so the output has no fixed width per
                // char.
                int chr = (int)str[i];
                strBuff = chr.ToString("X");
                if (strBuff.Length == 1)
                {
                    HexStr = HexStr + "0" + strBuff;
                }
                else
                {
                    HexStr = HexStr + strBuff;
                }
            }
            return HexStr;
        }
        private static System.Timers.Timer aTimer;

        /// <summary>
        /// A tempu.dat marker in the install folder signals a pending update. If it exists, all
        /// ObriRo processes are killed, the marker is deleted, and csm_flex_update.exe is started
        /// with /s and the runas verb. Any error, including a missing registry key, is swallowed.
        /// </summary>
        public static void CheckInstantUpdate()
        {
            try
            {
                string Dir = (string)Registry.LocalMachine.OpenSubKey("Software\\ObriRo").GetValue("DatabasePath", "");
                string update_path = Dir + "\\tempu.dat";
                if (File.Exists(update_path) == false) return;
                foreach (Process process in Process.GetProcesses())
                {
                    if (String.Compare("ObriRo", process.ProcessName, true) == 0)
                    {
                        process.Kill();
                    }
                }
                File.Delete(update_path);
                ProcessStartInfo psi = new ProcessStartInfo(Dir + "\\csm_flex_update.exe");
                psi.Verb = "runas";
                psi.Arguments = "/s";
                Process p = new Process();
                p.StartInfo = psi;
                p.Start();
                return ;
            }
            catch (Exception e)
            {
                
            }

        }
        /// <summary>
        /// The timer is disabled first so a slow network check cannot overlap the next tick. Every
        /// exit re-enables it.
        /// </summary>
        private static void OnTimedEvent(Object source, ElapsedEventArgs e)
        {
            aTimer.Enabled = false;
            try
            {
                string Dir = (string)Registry.LocalMachine.OpenSubKey("Software\\ObriRo").GetValue("DatabasePath", "");
                string sf = Dir + "\\settings.ini";
                
                CheckInstantUpdate();
                // Without a settings file, or without an Update value, the next check is one hour
                // later.
                if (File.Exists(sf) == false)
                {
                    aTimer.Interval = (1000 * 3600);
                    aTimer.Enabled = true;
                    return;
                }
                string Content; 
                using (StreamReader sr = File.OpenText(sf))
                {
                    Content = sr.ReadToEnd();
                }
                string pcid = InputGetFromString(Content,"Update");
                string ver = InputGetFromString(Content, "Version");
                if (pcid.Length == 0)
                {
                    aTimer.Interval = (1000 * 3600);
                    aTimer.Enabled = true;
                    return;
                }

                string site = InputGetFromString(Content, "UpdSite");
                // An empty UpdSite falls back to the default base URL. The Update and Version
                // values are sent hex-encoded.
                string Response = GetServerResponse((site.Length > 0 ? site : "https://updates.example/") + "gcd_check_update.php?rc=&idrs=" + ToHex(pcid) + "&ver=" + ToHex(ver));
                string linklabel = InputGetFromString(Response,"link");
                string v = InputGetFromString(Response, "version");
                // A reply without "OK=1;;" is retried after one minute, up to five times. After
                // that, processing goes on with whatever reply was received.
                if ((Response.IndexOf("OK=1;;") == -1) && (max_retries<5))
                {
                    max_retries++;
                    aTimer.Interval = (1000 * 60);
                    aTimer.Enabled = true;
                    return;
                }
                // An empty or unparsable version throws here. The catch then leads to the 12-hour
                // schedule.
                if (Convert.ToDouble(v) > Convert.ToDouble(ver))
                {
                    bool updated = UpdateSoftware(linklabel);
                    if (updated && (ver.Length > 0) && (v.Length > 0))
                    {
                        // Rewrites the Version entry in place so the next check compares against
                        // the installed version.
                        Content = Content.Replace("Version=" + ver + ";;", "Version=" + v+";;");
                        File.WriteAllText(sf, Content);
                    }
                    if (updated == false)
                    {
                        // A failed update is retried hourly while the counter is below five. After
                        // that it falls through to the 12-hour schedule.
                        if (max_retries < 5)
                        {
                            max_retries++;
                            aTimer.Interval = (1000 * 3600);
                            aTimer.Enabled = true;
                            return;
                        }
                    }
                }
                
            }
            catch
            {
               
            }
            // 1000 * 3600 * 12 is 43,200,000 ms, which is 12 hours and fits in an int.
            aTimer.Interval = 1000 * 3600 * 12;
            max_retries = 0;
            aTimer.Enabled = true;
            return;
        }
        
        public static void Download(string URL, string path)
        {
            using (WebClient wc = new WebClient())
            {
                // These ServicePointManager settings are process-wide, so they affect every later
                // web request in the service.
                System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12;
                System.Net.ServicePointManager.DefaultConnectionLimit = 9999;
                wc.DownloadFile(URL, path);
            }
        }
        /// <summary>
        /// Finds the first case-insensitive "src" after index 0 and returns the text between the
        /// next two double quotes. For example, `&lt;iframe src="a/b"&gt;` gives "a/b". It returns
        /// "" when "src" is absent or at index 0.
        /// </summary>
        public static string FindRedirect(string Path)
        {
            string sContent = null;

            StreamReader reader = File.OpenText(Path);
            sContent = reader.ReadToEnd();
            reader.Close();
            int pos = 0;
            int pos2 = 0;
            pos = sContent.IndexOf("src", StringComparison.CurrentCultureIgnoreCase);
            if (pos > 0)
            {
                pos = sContent.IndexOf('"', pos);
                pos2 = sContent.IndexOf('"', pos + 1);
                return sContent.Substring(pos + 1, pos2 - pos - 1);
            }
            else
            {
                return "";
            }
        }

        /// <summary>
        /// Downloads the response to gcd.tmp in the temp folder. If it contains a src link, it
        /// downloads that once in its place. It returns the file text and deletes the file. Any
        /// failure returns whatever was read, normally "".
        /// </summary>
        public static string GetServerResponse(string SendStr)
        {
            string tp = System.IO.Path.GetTempPath();
            string fnm = "gcd.tmp";
            string sContent = "";
            if (File.Exists(tp + fnm) == true)
            {
                File.Delete(tp + fnm);
            }
            try
            {
                Download(SendStr, tp + fnm);

                string s = FindRedirect(tp + fnm);
                if (s.Length > 0)
                {
                    File.Delete(tp + fnm);
                    Download(s, tp + fnm);
                }

                StreamReader reader = File.OpenText(tp + fnm);
                sContent = reader.ReadToEnd();
                reader.Close();
                File.Delete(tp + fnm);

                return sContent;
            }
            catch
            {
                return sContent;
            }
        }
        /// <summary>
        /// Downloads the installer to the temp folder, kills all ObriRo processes, and starts the
        /// installer silently with elevation. It returns true only when Start reports that a new
        /// process began. Any exception gives false.
        /// </summary>
        public static bool UpdateSoftware(string strLink)
        {
            try
            {
                string tp = System.IO.Path.GetTempPath();
                if (File.Exists(tp + "\\obriro_update.exe") == true) File.Delete(tp + "\\obriro_update.exe");
                Download(strLink, tp + "obriro_update.exe");
                if (File.Exists(tp + "obriro_update.exe") == false) return false;
                foreach (Process process in Process.GetProcesses())
                {
                    if (String.Compare("ObriRo", process.ProcessName, true) == 0)
                    {
                        process.Kill();
                    }
                }
                ProcessStartInfo psi = new ProcessStartInfo(tp + "obriro_update.exe");
                psi.Verb = "runas";
                psi.Arguments = "/s";
                Process p = new Process();
                p.StartInfo = psi;
                if (p.Start())
                {
                    return true;
                }

            }
            catch (Exception e)
            {
                
            }
            
            return false;
        }
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
        /// <summary>
        /// This sets the service's runtime name, separate from the name the installer registers.
        /// </summary>
        private void InitializeComponent()
        {
            this.ServiceName = "GarroVel";
        }
    }
}
