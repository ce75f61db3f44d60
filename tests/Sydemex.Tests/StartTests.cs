/*
 * Tests the program's start. Main, opened through reflection, shows the start page, and a build
 * copy missing one part exits without any window. The first test checks from the Idle event inside
 * the test process; the second starts the copy as a separate mono process and watches its exit.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Sydemex.Properties;
using Xunit;

namespace Sydemex.Tests
{
    public class StartTests
    {
        [Fact]
        public void MainOpensTheWizardOnItsStartPageAndNextGoesToTheOrderStep()
        {
            Program.behavior = new behavior();
            string title = null, version = null, libraryVersion = null, keyVersion = null, timeFormat = null, user = null, installed = null, next = null;
            EventHandler idle = null;
            // Main keeps running while the wizard is open, so the checks run from the Idle event.
            // The handler waits for a visible frmMain, reads the start page, clicks Next and
            // closes the form, which lets Invoke return.
            idle = (sender, e) =>
            {
                frmMain main = Application.OpenForms.OfType<frmMain>().FirstOrDefault(form => form.Visible);
                if (main == null)
                {
                    return;
                }
                // Unhooking first makes the handler run once; otherwise every later idle would
                // repeat the click.
                Application.Idle -= idle;
                Func<string, string> text = name => main.Controls.Find(name, true).Single().Text;
                title = main.Text;
                version = text("labSydemexVersion");
                libraryVersion = text("labSydemexDllVersion");
                keyVersion = text("labProductKeyVersion");
                timeFormat = text("labTimeFormat");
                user = text("labUserName");
                installed = text("labInstallDate");
                ((Button)main.Controls.Find("btnNext", true).First(button => button.Visible)).PerformClick();
                next = main.Text;
                main.Close();
            };
            Application.Idle += idle;
            // Main is non-public and static and takes no arguments. Any exception it throws comes
            // out wrapped in TargetInvocationException.
            typeof(Program).GetMethod("Main", BindingFlags.NonPublic | BindingFlags.Static).Invoke(null, null);

            Assert.Equal(Wizard.Title(1), title);
            Assert.Equal("Sydemex.exe " + FileVersionInfo.GetVersionInfo(typeof(frmMain).Assembly.Location).FileVersion, version);
            // The version block of the key library's stand-in (stubs/kmt.c).
            Assert.Equal(string.Format(Resources.START_VERSION_SYDEMEX_DLL, 3, 0, 1000, 1), libraryVersion);
            Assert.Equal(string.Format(Resources.START_VERSION_PRODUCT_KEY, 3, 0), keyVersion);
            Assert.Equal(Resources.START_TIME_FORMAT_A, timeFormat);
            Assert.Equal(Resources.START_USERNAME + Environment.UserName, user);
            Assert.Equal(File.GetLastWriteTime(typeof(frmMain).Assembly.Location).ToShortDateString(), installed);
            Assert.Equal(Wizard.Title(2), next);
        }

        /// <summary>
        /// Main's system check fails without an FZ DLL source, its key check without the key
        /// library: the start command then ends with no window (a window or a message would keep
        /// it running).
        /// </summary>
        [Theory]
        [InlineData("x64/mgc2fz.dll")]
        [InlineData("Sydemex.dll")]
        public void StartEndsWithNoWindowWhenAPartIsMissing(string missing)
        {
            string build = AppDomain.CurrentDomain.BaseDirectory;
            string copy = Path.Combine(Path.GetTempPath(), "sydemex-start-" + Guid.NewGuid().ToString("N"));
            foreach (string file in Directory.GetFiles(build, "*", SearchOption.AllDirectories))
            {
                // BaseDirectory ends with a separator. Trimming any leading slash keeps the
                // relative part from being rooted, which would make Path.Combine drop the copy
                // folder.
                string target = Path.Combine(copy, file.Substring(build.Length).TrimStart('/'));
                Directory.CreateDirectory(Path.GetDirectoryName(target));
                File.Copy(file, target);
            }
            File.Delete(Path.Combine(copy, missing));

            ProcessStartInfo start = new ProcessStartInfo("mono", "Sydemex.exe") { WorkingDirectory = copy, UseShellExecute = false };
            using (Process process = Process.Start(start))
            {
                // A process still running after 30 seconds is killed so it does not outlive the
                // test, then reported as a failure.
                bool ended = process.WaitForExit(30000);
                if (!ended)
                {
                    process.Kill();
                }
                Assert.True(ended, "the start command is still running");
                Assert.Equal(0, process.ExitCode);
            }
            Directory.Delete(copy, true);
        }
    }
}
