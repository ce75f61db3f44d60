using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using Sydemex.Properties;
using Xunit;

namespace Sydemex.Tests
{
    /// <summary>
    /// Drives frmMain as a user does: the visible step's own controls, with the message loop
    /// pumped. Output goes to a documents folder of the test's own.
    /// </summary>
    sealed class Wizard : IDisposable
    {
        public readonly frmMain Main;
        public readonly string Documents;

        public Wizard(string documents = null)
        {
            Documents = documents ?? Path.Combine(Path.GetTempPath(), "sydemex-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(Documents);
            Program.behavior = new behavior();
            Program.behavior.personalDirectory = Documents;
            Main = new frmMain();
            Main.Show();
            Application.DoEvents();
        }

        public frmStep Step
        {
            get { return Main.Controls.OfType<frmStep>().Single(step => step.Visible); }
        }

        public T Find<T>(string name) where T : Control
        {
            return (T)Step.Controls.Find(name, true).Single();
        }

        public string Text(string label)
        {
            return Find<Control>(label).Text;
        }

        public static string Title(int step)
        {
            return string.Format(Resources.STEP_NUMBER, step);
        }

        /// <summary>Clicks Next and checks the title that the next step shows.</summary>
        public void Next(int step)
        {
            Click("btnNext");
            Assert.Equal(Title(step), Main.Text);
        }

        public void Back(int step)
        {
            Click("btnReverse");
            Assert.Equal(Title(step), Main.Text);
        }

        public void Click(string button)
        {
            Find<Button>(button).PerformClick();
            Application.DoEvents();
        }

        public void Choose(string radio)
        {
            Find<RadioButton>(radio).Checked = true;
        }

        public void Type(string text)
        {
            Find<TextBox>("txbTextBox").Text = text;
            Application.DoEvents();
        }

        public bool NextEnabled
        {
            get { return Find<Button>("btnNext").Enabled; }
        }

        public string Information
        {
            get { return Text("labInformation"); }
        }

        /// <summary>Pumps messages until the executing step has moved on to the given step.</summary>
        public void WaitFor(int step)
        {
            Stopwatch watch = Stopwatch.StartNew();
            while (Main.Text != Title(step) && watch.Elapsed < TimeSpan.FromSeconds(60))
            {
                Application.DoEvents();
                Thread.Sleep(10);
            }
            Assert.Equal(Title(step), Main.Text);
        }

        /// <summary>The Sydemex path up to its Finish page; radio buttons 1 to 3 as on screen.</summary>
        public void RunSydemex(string manufacture, string product, int figures, int hardware, int tool)
        {
            Next(2);
            Choose("radButton1");
            Next(3);
            Type(manufacture);
            Next(4);
            Type(product);
            Next(5);
            Choose("radButton" + figures);
            Next(6);
            Choose("radButton" + hardware);
            Next(7);
            Choose("radButton" + tool);
            Next(8);
            Next(9);
            Next(10);
            WaitFor(11);
        }

        /// <summary>The Hermit Crab path up to its source step.</summary>
        public void RunHermitCrabToSource(string manufacture, string product, string magicCode, string productKey)
        {
            Next(2);
            Choose("radButton2");
            Next(3);
            Type(manufacture);
            Next(4);
            Type(product);
            Next(5);
            Choose(magicCode == null ? "radButton2" : "radButton1");
            int step = 6;
            if (magicCode != null)
            {
                Next(step++);
                Type(magicCode);
            }
            Next(step++);
            Choose(productKey.Length == 18 ? "radButton2" : "radButton1");
            Next(step++);
            Type(productKey);
            Next(step);
        }

        /// <summary>From the source step (the given one): source, Conditions and Execute, to Finish.</summary>
        public void RunHermitCrabFromSource(string source, int step)
        {
            Type(source);
            Next(step + 1);
            Next(step + 2);
            WaitFor(step + 3);
        }

        public void Dispose()
        {
            Main.Dispose();
        }
    }
}
