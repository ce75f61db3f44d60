/*
 * Tests the Sydemex path end to end. Each test drives a fresh Wizard through the steps, waits for
 * Execute to move on to Finish, and checks the Finish page, the copied and stamped DLLs and the
 * product key file. Other tests cover 18-digit keys with VB.NET output, a run blocked by an
 * earlier run's files, the name length rule and the back button.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using Sydemex.Properties;
using Xunit;

namespace Sydemex.Tests
{
    public class SydemexPathTests
    {
        static string[] Keys(string keyFile)
        {
            // A key line is a number, a tab and digits, with a stray CR allowed at the end. Header
            // lines fail the match, and group 2 is the key, so 7, tab, 1234 yields 1234.
            return File.ReadAllLines(keyFile).Select(line => Regex.Match(line, @"^(\d+)\t(\d*)\r?$"))
                       .Where(match => match.Success).Select(match => match.Groups[2].Value).ToArray();
        }

        [Fact]
        public void SydemexPathWritesStampedDllsAndTheKeyFile()
        {
            using (Wizard wizard = new Wizard())
            {
                // Choosing radButton1 on step 2 takes the Sydemex path. Step 5 keeps its 16-digit
                // default, and radButton2 on steps 6 and 7 gives CPU and C#.
                wizard.Next(2);
                wizard.Choose("radButton1");
                wizard.Next(3);
                wizard.Type("Acme");
                wizard.Next(4);
                wizard.Type("Widget");
                wizard.Next(5);
                wizard.Next(6);
                wizard.Choose("radButton2");
                wizard.Next(7);
                wizard.Choose("radButton2");
                wizard.Next(8);
                Assert.Equal(Resources.NOTES_TEXT, wizard.Text("txbTextBox"));
                // The notes step comes filled with NOTES_TEXT; the appended words must reach the
                // key file's NOTES line.
                wizard.Type(Resources.NOTES_TEXT + "first run");
                wizard.Next(9);
                Assert.Equal(string.Format(Resources.CONDITIONS_NUMBER_OF_FIGURES, 16, Program.behavior.numberOfKeys), wizard.Text("labCondition5"));
                wizard.Next(10);
                wizard.WaitFor(11);

                string product = Path.Combine(wizard.Documents, "Acme", "Widget");
                Assert.Equal(Resources.ERR_SUCCESS, wizard.Text("labResult1"));
                Assert.Equal(product, wizard.Text("labDirectory1"));
                Assert.StartsWith(Resources.FINISH_ELAPESED_TIME, wizard.Text("labElapsedTime"));
                foreach (string platform in new[] { "x86", "x64" })
                {
                    byte[] source = File.ReadAllBytes(Program.behavior.currentDirectory + "/" + platform + "/mgc2fz.dll");
                    Assert.Equal(source, File.ReadAllBytes(Path.Combine(product, platform, "outside", "mgc2fz.dll")));
                    // The outside copy must equal the source byte for byte, while the inside and
                    // installer DLLs must differ from it.
                    Assert.NotEqual(source, File.ReadAllBytes(Path.Combine(product, platform, "inside", "mgc2fz.dll")));
                    Assert.NotEqual(source, File.ReadAllBytes(Path.Combine(product, platform, "installer", "mgc2fzi.dll")));
                }
                string keyFile = Path.Combine(product, "Product Keys [Acme-Widget].txt");
                string text = File.ReadAllText(keyFile);
                foreach (string line in new[] { "KEY VERSION: 3.0", "TIME FORMAT: A", "MANUFACTURER: Acme", "PRODUCT NAME: Widget",
                                                "HARDWARE: CPU", "TOOL: C#", "NOTES: " + Resources.NOTES_TEXT + "first run",
                                                "byte[] id = new byte[192] {" })
                {
                    Assert.Contains(line, text);
                }
                Assert.Matches(@"MAGIC CODE 32: [0-9A-F]{8}\s+MAGIC CODE 64: [0-9A-F]{8}", text);
                // Exactly 192 bytes with the 0x prefix, matching the id array's size. The magic
                // codes carry no 0x prefix, so they are not counted.
                Assert.Equal(192, Regex.Matches(text, "0x[0-9A-F]{2}").Count);
                string[] keys = Keys(keyFile);
                Assert.Equal(Program.behavior.numberOfKeys, keys.Length);
                Assert.All(keys, key => Assert.Matches(@"^\d{16}$", key));
                Assert.Equal(keys.Length, keys.Distinct().Count());

                // Next on the Finish page ends the program.
                wizard.Click("btnNext");
                Assert.False(wizard.Main.Visible);
            }
        }

        [Fact]
        public void EighteenDigitsGiveTheOtherCountAndVbTheVbSyntax()
        {
            using (Wizard wizard = new Wizard())
            {
                // Next without a choice on step 2 also leads down the Sydemex path, as reaching
                // Finish at 11 and the key file show.
                wizard.Next(2);
                wizard.Next(3);
                wizard.Type("Acme");
                wizard.Next(4);
                wizard.Type("Gadget");
                wizard.Next(5);
                wizard.Next(6);
                // numberOfKeys is read after leaving the figures step with its 16-digit default.
                // Going back and choosing 18 digits must give a different count.
                int sixteen = Program.behavior.numberOfKeys;
                wizard.Back(5);
                wizard.Choose("radButton2");
                wizard.Next(6);
                Assert.NotEqual(sixteen, Program.behavior.numberOfKeys);
                // radButton1 for hardware and radButton3 for tool give HDD and VB.NET. That key
                // file uses ' comments and &H bytes.
                wizard.Choose("radButton1");
                wizard.Next(7);
                wizard.Choose("radButton3");
                wizard.Next(8);
                wizard.Next(9);
                wizard.Next(10);
                wizard.WaitFor(11);

                Assert.Equal(Resources.ERR_SUCCESS, wizard.Text("labResult1"));
                string keyFile = Path.Combine(wizard.Documents, "Acme", "Gadget", "Product Keys [Acme-Gadget].txt");
                string text = File.ReadAllText(keyFile);
                Assert.Contains("HARDWARE: HDD", text);
                Assert.Contains("TOOL: VB.NET", text);
                Assert.Contains("'" + Resources.SAVE_FILE_APP_ID, text);
                Assert.Contains("Dim id() As Byte = {", text);
                Assert.Equal(192, Regex.Matches(text, "&H[0-9A-F]{2}").Count);
                string[] keys = Keys(keyFile);
                Assert.Equal(Program.behavior.numberOfKeys, keys.Length);
                Assert.All(keys, key => Assert.Matches(@"^\d{18}$", key));
            }
        }

        [Fact]
        public void ARunIntoFoldersThatHoldAnEarlierRunEndsWithTheError()
        {
            using (Wizard wizard = new Wizard())
            {
                string earlier = Path.Combine(wizard.Documents, "Acme", "Widget", "x86", "inside", "mgc2fz.dll");
                // An inside DLL from an earlier run already exists. The run must end with an
                // IOException message, leave that file unchanged and write no key file.
                Directory.CreateDirectory(Path.GetDirectoryName(earlier));
                File.WriteAllText(earlier, "earlier run");

                wizard.RunSydemex("Acme", "Widget", 1, 1, 1);

                Assert.Contains("IOException", wizard.Text("labResult1"));
                Assert.Equal("earlier run", File.ReadAllText(earlier));
                Assert.False(File.Exists(Path.Combine(wizard.Documents, "Acme", "Widget", "Product Keys [Acme-Widget].txt")));
            }
        }

        [Fact]
        public void ManufacturerAndProductNameNeedMoreThanThreeCharacters()
        {
            using (Wizard wizard = new Wizard())
            {
                wizard.Next(2);
                wizard.Next(3);
                Assert.False(wizard.NextEnabled);
                // Seven characters with padding still fail, so surrounding spaces don't count
                // toward the more-than-three rule; four letters enable Next.
                wizard.Type("  Acm  ");
                Assert.False(wizard.NextEnabled);
                wizard.Type("Acme");
                Assert.True(wizard.NextEnabled);
                wizard.Next(4);
                wizard.Type("Wid");
                Assert.False(wizard.NextEnabled);
            }
        }

        [Fact]
        public void BackFromEveryStepReturnsToTheStepBefore()
        {
            using (Wizard wizard = new Wizard())
            {
                // Index 0 is a placeholder so that steps[n] is the form shown at step n; steps[1]
                // is the start page.
                List<frmStep> steps = new List<frmStep> { null, wizard.Step };
                for (int step = 2; step <= 9; step++)
                {
                    // step is the page being moved to, so the names go into the manufacturer (3)
                    // and product (4) pages, whose Next stays disabled while empty.
                    if (step == 4)
                    {
                        wizard.Type("Acme");
                    }
                    else if (step == 5)
                    {
                        wizard.Type("Widget");
                    }
                    wizard.Next(step);
                    steps.Add(wizard.Step);
                }
                for (int step = 8; step >= 1; step--)
                {
                    wizard.Back(step);
                    // Same, not equal: each Back must show the very form instance used going
                    // forward.
                    Assert.Same(steps[step], wizard.Step);
                }
            }
        }
    }
}
