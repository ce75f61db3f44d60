/*
 * Tests the Hermit Crab path, which takes a DLL stamped by a full Sydemex-path run and moves its
 * identity into a new DLL. Each test makes that source with StampedSource, drives a fresh Wizard
 * through the Hermit Crab steps, and checks the Finish page and the files written. With a magic
 * code the source step is 9; without one it is 8.
 */
using System;
using System.IO;
using System.Linq;
using System.Text;
using Sydemex.Properties;
using Xunit;

namespace Sydemex.Tests
{
    public class HermitCrabPathTests
    {
        /// <summary>
        /// A Sydemex-path run for Acme/Widget with 16-digit keys: the stamped x64 inside DLL, its
        /// magic code 64 and one of its keys.
        /// </summary>
        static string StampedSource(out string magicCode, out string productKey)
        {
            using (Wizard wizard = new Wizard())
            {
                // Arguments 1, 1, 1 pick the first radio button on the figures, hardware and tool
                // steps, which gives 16-digit keys and HDD.
                wizard.RunSydemex("Acme", "Widget", 1, 1, 1);
                string product = Path.Combine(wizard.Documents, "Acme", "Widget");
                string[] lines = File.ReadAllLines(Path.Combine(product, "Product Keys [Acme-Widget].txt"));
                // The prefix is 15 characters, so Substring(15, 8) takes the 8 hex digits after
                // it; Single throws unless exactly one such line exists.
                magicCode = lines.Single(line => line.StartsWith("MAGIC CODE 64: ")).Substring(15, 8);
                // Key lines are number, tab, key: the prefix 7 and a tab matches key 7 only, not
                // key 70, and Substring(2, 16) skips those two characters to take the 16 digits.
                productKey = lines.Single(line => line.StartsWith("7\t")).Substring(2, 16);
                return Path.Combine(product, "x64", "inside", "mgc2fz.dll");
            }
        }

        static bool Holds(string file, byte[] bytes)
        {
            byte[] data = File.ReadAllBytes(file);
            // Tries every start offset where the pattern still fits: a 10-byte file and a 4-byte
            // pattern give offsets 0 to 6. A pattern longer than the file makes the count
            // negative, and Enumerable.Range throws.
            return Enumerable.Range(0, data.Length - bytes.Length + 1).Any(i => data.Skip(i).Take(bytes.Length).SequenceEqual(bytes));
        }

        [Fact]
        public void HermitCrabPathMovesTheIdentityIntoANewDll()
        {
            string magicCode, productKey;
            string source = StampedSource(out magicCode, out productKey);
            // Documents is the source's own folder, so the output path built below is nested
            // inside it.
            using (Wizard wizard = new Wizard(Path.GetDirectoryName(source)))
            {
                // Steps run magic code 6, key digits 7, key 8 and source 9, then Conditions 10,
                // Execute 11 and Finish 12.
                wizard.RunHermitCrabToSource("Acme", "Widget", magicCode, productKey);
                wizard.Type(source);
                wizard.Next(10);
                string output = Path.Combine(wizard.Documents, "Acme", "Widget", "x64", "inside") + "/";
                Assert.Equal(string.Format(Resources.SOURCE_VERSION, 5, 1200), wizard.Text("labCondition5"));
                Assert.Equal(source, wizard.Text("labCondition7b"));
                Assert.Equal(output, wizard.Text("labCondition8b"));
                wizard.Next(11);
                wizard.WaitFor(12);

                Assert.Equal(Resources.ERR_SUCCESS, wizard.Text("labResult1"));
                Assert.Equal("", wizard.Text("labElapsedTime"));
                string moved = output + "mgc2fzi.dll";
                Assert.True(Holds(moved, Encoding.ASCII.GetBytes("Acme")));
                Assert.True(Holds(moved, Encoding.ASCII.GetBytes("Widget")));
                Assert.True(Holds(moved, Encoding.ASCII.GetBytes(productKey)));
                // The magic code is hex text. Parsed to a uint, its bytes are searched in machine
                // byte order, so on little-endian x86 or x64 1234ABCD is sought as CD AB 34 12.
                Assert.True(Holds(moved, BitConverter.GetBytes(Convert.ToUInt32(magicCode, 16))));
            }
        }

        [Fact]
        public void InstallerSkipsTheMagicCodeAndWritesBelowInstaller()
        {
            string magicCode, productKey;
            string source = StampedSource(out magicCode, out productKey);
            using (Wizard wizard = new Wizard())
            {
                wizard.RunHermitCrabToSource("Acme", "Widget", null, productKey);
                // Going back to radio step 5 and forward again must reach source step 8. That
                // needs the earlier key to be kept, since a disabled Next would leave the title
                // unchanged.
                wizard.Back(7);
                wizard.Back(6);
                wizard.Back(5);
                Assert.IsType<frmRadioButtons>(wizard.Step);
                wizard.Next(6);
                wizard.Next(7);
                wizard.Next(8);
                wizard.RunHermitCrabFromSource(source, 8);

                Assert.Equal(Resources.ERR_SUCCESS, wizard.Text("labResult1"));
                Assert.True(File.Exists(Path.Combine(wizard.Documents, "Acme", "Widget", "x64", "installer", "mgc2fzi.dll")));
            }
        }

        [Fact]
        public void ARefusedMoveLeavesNoDllAndEndsWithItsMessage()
        {
            string magicCode, productKey;
            string source = StampedSource(out magicCode, out productKey);
            using (Wizard wizard = new Wizard())
            {
                wizard.RunHermitCrabToSource("Acme", "Gadget", magicCode, productKey);
                wizard.RunHermitCrabFromSource(source, 9);

                Assert.Equal(Resources.ERR_PRODUCTNAME, wizard.Text("labResult1"));
                Assert.False(File.Exists(Path.Combine(wizard.Documents, "Acme", "Gadget", "x64", "inside", "mgc2fzi.dll")));
            }
        }

        [Fact]
        public void ChecksOfMagicCodeProductKeyAndSourceShowTheirMessages()
        {
            using (Wizard wizard = new Wizard())
            {
                wizard.RunHermitCrabToSource("Acme", "Widget", "1234ABCD", "123456789012345678");
                wizard.Type("abc");
                Assert.Equal("", wizard.Information);
                Assert.False(wizard.NextEnabled);
                wizard.Type("/no/such/mgc2fz.dll");
                Assert.Equal(Resources.SOURCE_ERROR, wizard.Information);
                Assert.False(wizard.NextEnabled);

                // An 18-digit key fits 18 digits and is too long for 16.
                wizard.Back(8);
                Assert.True(wizard.NextEnabled);
                wizard.Back(7);
                // With 16 digits chosen, the kept 18-digit key fails. Fifteen digits clear the
                // message but keep Next disabled.
                wizard.Choose("radButton1");
                wizard.Next(8);
                Assert.Equal(Resources.PRODUCTKEY_ERROR, wizard.Information);
                Assert.False(wizard.NextEnabled);
                wizard.Type("123456789012345");
                Assert.Equal("", wizard.Information);
                Assert.False(wizard.NextEnabled);

                wizard.Back(7);
                wizard.Back(6);
                wizard.Type("00000000");
                Assert.Equal(Resources.MAGICCODE_ERR_ZERO, wizard.Information);
                Assert.False(wizard.NextEnabled);
                wizard.Type("1234ABCG");
                Assert.Equal(Resources.MAGICCODE_ERR_CONVERT, wizard.Information);
                Assert.False(wizard.NextEnabled);
                wizard.Type("1234ABCD");
                Assert.Equal("", wizard.Information);
                Assert.True(wizard.NextEnabled);
            }
        }
    }
}
