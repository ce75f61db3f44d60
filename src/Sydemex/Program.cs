/*
 * Runs a step-by-step WinForms tool whose screens share one static behavior object. Main opens the
 * main form only when both diagnosis checks pass, and it shows any escaping exception in a message
 * box. frmStart is the first step: it fills labels with file versions, key version, time format,
 * user and install date, and copies the first file's major and minor version into behavior.
 * frmTextBox is one reusable input step whose purpose constant picks its prompt, limits,
 * validation and the behavior field it writes. For the SOURCE purpose it also builds the output
 * paths.
 */
using System;
using System.IO;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Sydemex
{
    static class Program
    {
        /// <summary>
        /// Holds the last form made by CreateExcuting1Form so that RefleshExcuting1Form can update
        /// it later.
        /// </summary>
        static private frmExecuting1 frmExecuting1;
        [STAThread]
        static void Main()
        {
            try
            {
                diagnosis diagnosis = new diagnosis();
                // The && short-circuits, so DiagnoseKey runs only after DiagnoseSystem returns
                // true. If either check fails, the UI is never started and Main falls through to
                // Exit.
                if (diagnosis.DiagnoseSystem() == true && diagnosis.DiagnoseKey() == true)
                {
                    Application.EnableVisualStyles();
                    Application.SetCompatibleTextRenderingDefault(false);
                    Application.Run(new frmMain());
                }
            }
            catch (Exception fatal)
            {
                MessageBox.Show(fatal.ToString(), Properties.Resources.PRODUCT_NAME, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            // Reached after the main form closes, after a failed diagnosis, or after the error box
            // is dismissed.
            Application.Exit();
        }
        public static frmExecuting1 CreateExcuting1Form()
        {
            frmExecuting1 = new frmExecuting1();
            return (frmExecuting1);
        }
        /// <summary>
        /// Must be called after CreateExcuting1Form, because it writes to the progress bar of the
        /// form stored there. The count must lie within that bar's Minimum..Maximum range.
        /// </summary>
        public static void RefleshExcuting1Form(int count)
        {
            frmExecuting1.pgbGenerating.Value = count;
        }

        /// <summary>
        /// Shared state that every step form reads and writes. For example, MakePathName reads
        /// manufacture and productName, which other frmTextBox steps store in it.
        /// </summary>
        public static behavior behavior = new behavior();
    }
    /// <summary>
    /// The first step screen. It hides the back button and shows version and licence details before
    /// moving on.
    /// </summary>
    public class frmStart : frmStep
    {
        private IContainer components;
        internal PictureBox picLine0;
        internal PictureBox picLine1;
        private Label labSydemexDllVersion;
        private Label labFZDllVersion;
        private Label labInstallDate;
        private Label labUserName;
        private Label labTimeFormat;
        private Label labProductKeyVersion;
        private Label labSydemexVersion;
        private Button btnNext;

        /// <summary>
        /// The frmStart step always answers true to the base class's moveCursor query.
        /// </summary>
        public override bool moveCursor
        {
            get
            {
                return (true);
            }
        }

        public frmStart()
        {
            InitializeComponent();
            btnReverse.Visible = false;
            labMessage.Text = Properties.Resources.START_MESSAGE;
            btnNext.Text = Properties.Resources.STEP_NEXT;
            // Index 0, 1 and 2 of each array line up with the three file names and their three
            // matching format strings.
            uint[] major = new uint[3],
                      minor = new uint[3],
                      build = new uint[3],
                      revision = new uint[3];
            string[] fileNames = {Properties.Resources.PRODUCT_SYDEMEX,
                                  Properties.Resources.PRODUCT_SYDEMEX_DLL,
                                  Properties.Resources.PRODUCT_FZ_DLL},
                     formats = {Properties.Resources.START_VERSION_SYDEMEX,
                                Properties.Resources.START_VERSION_SYDEMEX_DLL,
                                Properties.Resources.START_VERSION_FZ_DLL},
                     fileVersion = new string[3];
            for (int i = 0; i < 3; i++)
            {
                kmt.kmtGetFileVersion(fileNames[i], ref major[i], ref minor[i], ref build[i], ref revision[i]);
                fileVersion[i] = String.Format(formats[i], major[i], minor[i], build[i], revision[i]);
            }
            labSydemexVersion.Text = fileVersion[0];
            labSydemexDllVersion.Text = fileVersion[1];
            labFZDllVersion.Text = fileVersion[2];

            // Only the first file's version is kept in behavior; the other two are shown on labels
            // only.
            Program.behavior.major = major[0];
            Program.behavior.minor = minor[0];
            int keyVersion = kmt.kmtGetVersionOfKey();
            int timeFormat = kmt.kmtGetFormatOfTime();
            // Any value other than 1 or 2, including unexpected ones, falls back to format A.
            switch (timeFormat)
            {
                case (1):
                    labTimeFormat.Text = Properties.Resources.START_TIME_FORMAT_B;
                    break;
                case (2):
                    labTimeFormat.Text = Properties.Resources.START_TIME_FORMAT_C;
                    break;
                default:
                    labTimeFormat.Text = Properties.Resources.START_TIME_FORMAT_A;
                    break;
            }
            // Splits a two-digit key version into tens and units, so 23 is shown as 2 and 3. For
            // non-negative values the second expression is the remainder modulo 10.
            labProductKeyVersion.Text = String.Format(Properties.Resources.START_VERSION_PRODUCT_KEY, keyVersion / 10, keyVersion - keyVersion / 10 * 10);
            labUserName.Text = Properties.Resources.START_USERNAME + Program.behavior.userName;
            labInstallDate.Text = Program.behavior.installDate;
            SetImage(-1);
        }
        /// <summary>
        /// Passes 1 to the base class's ShowForm; frmTextBox's Next does the same.
        /// </summary>
        private void btnNext_Click(object sender, EventArgs e)
        {
            ShowForm(1);
        }
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
        /// <summary>
        /// Lays out this form's own controls. picStep, labMessage and btnReverse come from frmStep
        /// and are only reset and re-stacked here. Each SetChildIndex(…, 0) call brings a control
        /// to the front, so btnNext, called last, ends up on top.
        /// </summary>
        private void InitializeComponent()
        {
            this.picLine0 = new PictureBox();
            this.picLine1 = new PictureBox();
            this.labSydemexDllVersion = new Label();
            this.labFZDllVersion = new Label();
            this.labInstallDate = new Label();
            this.labUserName = new Label();
            this.labTimeFormat = new Label();
            this.labProductKeyVersion = new Label();
            this.labSydemexVersion = new Label();
            this.btnNext = new Button();
            ((ISupportInitialize)(this.picStep)).BeginInit();
            ((ISupportInitialize)(this.picLine0)).BeginInit();
            ((ISupportInitialize)(this.picLine1)).BeginInit();
            this.SuspendLayout();
            // 
            // labMessage
            // 
            this.labMessage.Text = "";
            // 
            // picLine0
            // 
            this.picLine0.BackColor = Color.Black;
            this.picLine0.Location = new Point(20, 160);
            this.picLine0.Name = "picLine0";
            this.picLine0.Size = new Size(455, 1);
            this.picLine0.TabIndex = 54;
            this.picLine0.TabStop = false;
            // 
            // picLine1
            // 
            this.picLine1.BackColor = Color.Black;
            this.picLine1.Location = new Point(20, 210);
            this.picLine1.Name = "picLine1";
            this.picLine1.Size = new Size(455, 1);
            this.picLine1.TabIndex = 53;
            this.picLine1.TabStop = false;
            // 
            // labSydemexDllVersion
            // 
            this.labSydemexDllVersion.AutoSize = true;
            this.labSydemexDllVersion.Location = new Point(25, 235);
            this.labSydemexDllVersion.Name = "labSydemexDllVersion";
            this.labSydemexDllVersion.Size = new Size(149, 12);
            this.labSydemexDllVersion.TabIndex = 52;
            this.labSydemexDllVersion.Text = "Sydemex.dll 5.1300.3548.1000";
            // 
            // labFZDllVersion
            // 
            this.labFZDllVersion.AutoSize = true;
            this.labFZDllVersion.Location = new Point(25, 250);
            this.labFZDllVersion.Name = "labFZDllVersion";
            this.labFZDllVersion.Size = new Size(129, 12);
            this.labFZDllVersion.TabIndex = 51;
            this.labFZDllVersion.Text = "mgc2fz.dll 5.1200.1000";
            // 
            // labInstallDate
            // 
            this.labInstallDate.AutoSize = true;
            this.labInstallDate.Font = new Font("MS UI Gothic", 9F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(128)));
            this.labInstallDate.Location = new Point(25, 135);
            this.labInstallDate.Name = "labInstallDate";
            this.labInstallDate.Size = new Size(62, 12);
            this.labInstallDate.TabIndex = 50;
            this.labInstallDate.Text = "Install date";
            // 
            // labUserName
            // 
            this.labUserName.AutoSize = true;
            this.labUserName.Font = new Font("MS UI Gothic", 9F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(128)));
            this.labUserName.Location = new Point(25, 120);
            this.labUserName.Name = "labUserName";
            this.labUserName.Size = new Size(60, 12);
            this.labUserName.TabIndex = 49;
            this.labUserName.Text = "User name";
            // 
            // labTimeFormat
            // 
            this.labTimeFormat.AutoSize = true;
            this.labTimeFormat.Location = new Point(25, 185);
            this.labTimeFormat.Name = "labTimeFormat";
            this.labTimeFormat.Size = new Size(70, 12);
            this.labTimeFormat.TabIndex = 48;
            this.labTimeFormat.Text = "Time Format";
            // 
            // labProductKeyVersion
            // 
            this.labProductKeyVersion.AutoSize = true;
            this.labProductKeyVersion.Font = new Font("MS UI Gothic", 9F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(128)));
            this.labProductKeyVersion.Location = new Point(25, 170);
            this.labProductKeyVersion.Name = "labProductKeyVersion";
            this.labProductKeyVersion.Size = new Size(110, 12);
            this.labProductKeyVersion.TabIndex = 47;
            this.labProductKeyVersion.Text = "Product Key Version";
            // 
            // labSydemexVersion
            // 
            this.labSydemexVersion.AutoSize = true;
            this.labSydemexVersion.Location = new Point(25, 220);
            this.labSydemexVersion.Name = "labSydemexVersion";
            this.labSydemexVersion.Size = new Size(155, 12);
            this.labSydemexVersion.TabIndex = 46;
            this.labSydemexVersion.Text = "Sydemex.exe 1.1200.9032.1000";
            // 
            // btnNext
            // 
            this.btnNext.Location = new Point(395, 285);
            this.btnNext.Name = "btnNext";
            this.btnNext.Size = new Size(80, 25);
            this.btnNext.TabIndex = 101;
            this.btnNext.Text = ">>";
            this.btnNext.UseVisualStyleBackColor = true;
            this.btnNext.Click += new EventHandler(this.btnNext_Click);
            // 
            // frmStart
            // 
            this.AcceptButton = this.btnNext;
            this.AutoScaleDimensions = new SizeF(6F, 12F);
            this.ClientSize = new Size(494, 322);
            this.Controls.Add(this.btnNext);
            this.Controls.Add(this.picLine0);
            this.Controls.Add(this.picLine1);
            this.Controls.Add(this.labSydemexDllVersion);
            this.Controls.Add(this.labFZDllVersion);
            this.Controls.Add(this.labInstallDate);
            this.Controls.Add(this.labUserName);
            this.Controls.Add(this.labTimeFormat);
            this.Controls.Add(this.labProductKeyVersion);
            this.Controls.Add(this.labSydemexVersion);
            this.Name = "frmStart";
            this.Text = "Start";
            this.Controls.SetChildIndex(this.picStep, 0);
            this.Controls.SetChildIndex(this.btnReverse, 0);
            this.Controls.SetChildIndex(this.labMessage, 0);
            this.Controls.SetChildIndex(this.labSydemexVersion, 0);
            this.Controls.SetChildIndex(this.labProductKeyVersion, 0);
            this.Controls.SetChildIndex(this.labTimeFormat, 0);
            this.Controls.SetChildIndex(this.labUserName, 0);
            this.Controls.SetChildIndex(this.labInstallDate, 0);
            this.Controls.SetChildIndex(this.labFZDllVersion, 0);
            this.Controls.SetChildIndex(this.labSydemexDllVersion, 0);
            this.Controls.SetChildIndex(this.picLine1, 0);
            this.Controls.SetChildIndex(this.picLine0, 0);
            this.Controls.SetChildIndex(this.btnNext, 0);
            ((ISupportInitialize)(this.picStep)).EndInit();
            ((ISupportInitialize)(this.picLine0)).EndInit();
            ((ISupportInitialize)(this.picLine1)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
    /// <summary>
    /// Purpose codes passed to the constructor. Any value not matched in the switches behaves as
    /// MAGICCODE, since MAGICCODE is handled by default.
    /// </summary>
    public class frmTextBox : frmStep
    {
        public const int MAGICCODE = 0,
                        MANUFACTURE = 1,
                        NOTES = 2,
                        PRODUCTKEY = 3,
                        PRODUCTNAME = 4,
                        SOURCE = 5;
        private int myPurpose;
        private IContainer components;
        private Button btnNext;
        private TextBox txbTextBox;
        private Button btnRefer;
        private OpenFileDialog openFileDialog;

        public override bool moveCursor
        {
            get
            {
                return (false);
            }
        }

        /// <summary>
        /// Purposes not matched in the switch keep ORDER_UNKNOWN for SetImage. NOTES enables Next
        /// at once because CheckText never runs for NOTES.
        /// </summary>
        public frmTextBox(int purpose)
        {
            int orderContent = ORDER_UNKNOWN;
            myPurpose = purpose;
            InitializeComponent();
            switch (purpose)
            {
                case (SOURCE):
                    labMessage.Text = Properties.Resources.SOURCE_MESSAGE;
                    txbTextBox.Width = 430;
                    txbTextBox.MaxLength = 260;
                    txbTextBox.ImeMode = ImeMode.NoControl;
                    btnRefer.Visible = true;
                    btnRefer.Focus();
                    orderContent = ORDER_HERMITCRAB;
                    break;
                case (PRODUCTNAME):
                    labMessage.Text = Properties.Resources.PRODUCTNAME_MESSAGE;
                    txbTextBox.MaxLength = 31;
                    txbTextBox.ImeMode = ImeMode.Disable;
                    break;
                case (PRODUCTKEY):
                    labMessage.Text = Properties.Resources.PRODUCTKEY_MESSAGE;
                    // The product key must be exactly this many characters, because CheckText
                    // enables Next only when the trimmed length equals MaxLength.
                    txbTextBox.MaxLength = (int)Program.behavior.figures;
                    txbTextBox.ImeMode = ImeMode.Disable;
                    orderContent = ORDER_HERMITCRAB;
                    break;
                case (NOTES):
                    labMessage.Text = Properties.Resources.NOTES_MESSAGE;
                    txbTextBox.Multiline = true;
                    txbTextBox.Height = 140;
                    txbTextBox.MaxLength = 500;
                    txbTextBox.ImeMode = ImeMode.NoControl;
                    btnNext.Enabled = true;
                    orderContent = ORDER_SYDEMEX;
                    break;
                case (MANUFACTURE):
                    labMessage.Text = Properties.Resources.MANUFACTURE_MESSAGE;
                    txbTextBox.MaxLength = 31;
                    txbTextBox.ImeMode = ImeMode.Disable;
                    break;
                default:
                    labMessage.Text = Properties.Resources.MAGICCODE_MESSAGE;
                    txbTextBox.MaxLength = 8; // in this case
                    txbTextBox.ImeMode = ImeMode.Disable;
                    orderContent = ORDER_HERMITCRAB;
                    break;
            }
            SetImage(orderContent);
            btnNext.Text = Properties.Resources.STEP_NEXT;
        }
        /// <summary>
        /// Clears the input and sets the step image again for the given order, without changing the
        /// purpose.
        /// </summary>
        public void InitializeForm(int orderContent)
        {
            txbTextBox.Text = "";
            SetImage(orderContent);
        }
        /// <summary>
        /// NOTES starts from a resource template rather than empty text.
        /// </summary>
        public void InitializeForm()
        {
            if (myPurpose == NOTES)
            {
                txbTextBox.Text = Properties.Resources.NOTES_TEXT;
                return;
            }
            txbTextBox.Text = "";
        }
        /// <summary>
        /// Runs each time the form is shown. PRODUCTKEY reloads MaxLength from behavior.figures
        /// because the figure count may have changed since construction. SOURCE and PRODUCTKEY
        /// re-check text that is already present, so Next matches it. SOURCE leaves focus on the
        /// browse button instead of the text box.
        /// </summary>
        private void frmTextBox_VisibleChanged(object sender, EventArgs e)
        {
            if (this.Visible)
            {
                bool check = false,
                     focus = true;
                switch (myPurpose)
                {
                    case (SOURCE):
                        check = true;
                        focus = false;
                        btnRefer.Focus();
                        break;
                    case (PRODUCTKEY):
                        check = true;
                        txbTextBox.MaxLength = (int)Program.behavior.figures;
                        break;
                    case (NOTES):
                        txbTextBox.Select(txbTextBox.MaxLength, 1);
                        break;
                }
                if (focus == true)
                {
                    txbTextBox.Focus();
                }
                if (check == true)
                {
                    CheckText();
                }
            }
        }
        /// <summary>
        /// NOTES is excluded because any text, even empty, is accepted there.
        /// </summary>
        private void textbox_TextChanged(object sender, EventArgs e)
        {
            if (myPurpose != NOTES)
            {
                CheckText();
            }
        }
        private void btnRefer_Click(object sender, EventArgs e)
        {
            if (openFileDialog.ShowDialog() == DialogResult.OK)
            {
                txbTextBox.Text = openFileDialog.FileName;
            }
        }
        /// <summary>
        /// Stores the trimmed text in the behavior field that matches the purpose. The hex parse
        /// for the default case relies on CheckText having enabled Next only for 8 characters that
        /// parse to a non-zero value.
        /// </summary>
        private void btnNext_Click(object sender, EventArgs e)
        {
            String inputText = txbTextBox.Text.Trim();
            switch (myPurpose)
            {
                case (SOURCE):
                    Program.behavior.source = inputText;
                    // Needs manufacture and productName to be set already, because MakePathName
                    // formats them into the output directory.
                    MakePathName();
                    break;
                case (PRODUCTNAME):
                    Program.behavior.productName = inputText;
                    break;
                case (PRODUCTKEY):
                    Program.behavior.productKey = inputText;
                    break;
                case (NOTES):
                    Program.behavior.notes = inputText;
                    break;
                case (MANUFACTURE):
                    Program.behavior.manufacture = inputText;
                    break;
                default:
                    Program.behavior.magicCode = Convert.ToUInt32(inputText, 16);
                    break;
            }
            ShowForm(1);
        }
        /// <summary>
        /// Works out the Next button state and an information message together. An empty message is
        /// passed whenever no error case applies.
        /// </summary>
        private void CheckText()
        {
            String textNow = txbTextBox.Text.Trim(),
                   text = "";
            bool enabled = false;
            switch (myPurpose)
            {
                case (PRODUCTKEY):
                    if (textNow.Length > Program.behavior.figures)
                    {
                        text = Properties.Resources.PRODUCTKEY_ERROR;
                    }
                    else
                    {
                        // For example, with figures 20 the button turns on only at exactly 20
                        // trimmed characters; spaces around the key do not count.
                        enabled = (textNow.Length == txbTextBox.MaxLength);
                    }
                    break;
                case (MAGICCODE):
                    try
                    {
                        // Text shorter or longer than 8 characters leaves Next disabled and shows
                        // no message. Text of 8 non-hex characters throws inside Convert.ToUInt32
                        // and lands in the catch.
                        if (textNow.Length == 8)
                        {
                            if (Convert.ToUInt32(textNow, 16) == 0)
                            {
                                text = Properties.Resources.MAGICCODE_ERR_ZERO;
                            }
                            else
                            {
                                enabled = true;
                            }
                        }
                    }
                    catch
                    {
                        text = Properties.Resources.MAGICCODE_ERR_CONVERT;
                    }
                    break;
                case (SOURCE):
                    // Paths of 3 or fewer characters are ignored silently. Longer ones must name
                    // an existing file, or the source error is shown.
                    if (textNow.Length > 3)
                    {
                        if (File.Exists(textNow))
                        {
                            enabled = true;
                        }
                        else
                        {
                            text = Properties.Resources.SOURCE_ERROR;
                        }
                    }
                    break;
                default:
                    if (textNow.Length > 3) // for safe
                    {
                        enabled = true;
                    }
                    break;
            }
            ShowInformation(text);
            btnNext.Enabled = enabled;
        }
        /// <summary>
        /// Reads the chosen source file's version and derives the platform and output paths from
        /// it. The directory, subfolder and file name strings are joined without separators, so any
        /// separators must come from the resources.
        /// </summary>
        private void MakePathName()
        {
            uint major = 0,
                 minor = 0,
                 build = 0,
                 revision = 0;
            kmt.kmtGetFileVersion(Program.behavior.source, ref major, ref minor, ref build, ref revision);
            // This is build modulo 100: a build of 3564 gives 3564 - 3500 = 64, which picks the
            // x64 paths. Any other remainder picks x86.
            UInt32 bitsize = build - build / 100 * 100;
            String outputDirectory = String.Format(Properties.Resources.OUTPUT_DIRECTORY, Program.behavior.personalDirectory, Program.behavior.manufacture, Program.behavior.productName);
            String bs;
            if (bitsize == 64)
            {
                bs = Properties.Resources.OUTPUT_X64;
            }
            else
            {
                bs = Properties.Resources.OUTPUT_X86;
            }
            outputDirectory += bs;
            // Only order ORDER_HERMITCRAB adds the installer or inside subfolder and targets the
            // installer file name. Other orders target the DLL name.
            if (order == ORDER_HERMITCRAB)
            {
                if (Program.behavior.hisPurpose == 1)
                {
                    bs = Properties.Resources.OUTPUT_INSTALLER;
                }
                else
                {
                    bs = Properties.Resources.OUTPUT_INSIDE;
                }
                outputDirectory += bs;
                Program.behavior.fileName = Properties.Resources.FZ_INSTALLER_NAME;
            }
            else
            {
                Program.behavior.fileName = Properties.Resources.FZ_DLL_NAME;
            }
            Program.behavior.outputDirectory = outputDirectory;
            // Keeps only the major and minor parts of the source version.
            Program.behavior.sourceVersion = String.Format(Properties.Resources.SOURCE_VERSION, major, minor);
            Program.behavior.destination = Program.behavior.outputDirectory + Program.behavior.fileName;
            if (bitsize == 64)
            {
                // Uses the same build-derived bitsize as the output folder, so the copy source and
                // the destination agree on platform.
                Program.behavior.copySource = Program.behavior.currentDirectory + Properties.Resources.FZ_DLL_SOURCE64;
            }
            else
            {
                Program.behavior.copySource = Program.behavior.currentDirectory + Properties.Resources.FZ_DLL_SOURCE32;
            }

        }
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
        /// <summary>
        /// Next starts disabled; CheckText, or the NOTES case in the constructor, turns it on. The
        /// browse button is hidden unless the purpose is SOURCE.
        /// </summary>
        private void InitializeComponent()
        {
            this.btnNext = new Button();
            this.txbTextBox = new TextBox();
            this.btnRefer = new Button();
            this.openFileDialog = new OpenFileDialog();
            ((ISupportInitialize)(this.picStep)).BeginInit();
            this.SuspendLayout();
            // 
            // labMessage
            // 
            this.labMessage.Text = "";
            // 
            // btnNext
            // 
            this.btnNext.Enabled = false;
            this.btnNext.Location = new Point(395, 285);
            this.btnNext.Name = "btnNext";
            this.btnNext.Size = new Size(80, 25);
            this.btnNext.TabIndex = 101;
            this.btnNext.Text = ">>";
            this.btnNext.UseVisualStyleBackColor = true;
            this.btnNext.Click += new EventHandler(this.btnNext_Click);
            // 
            // txbTextBox
            // 
            this.txbTextBox.ImeMode = ImeMode.Disable;
            this.txbTextBox.Location = new Point(20, 125);
            this.txbTextBox.MaxLength = 32;
            this.txbTextBox.Name = "txbTextBox";
            this.txbTextBox.Size = new Size(454, 19);
            this.txbTextBox.TabIndex = 0;
            this.txbTextBox.TextChanged += new EventHandler(this.textbox_TextChanged);
            // 
            // btnRefer
            // 
            this.btnRefer.Location = new Point(455, 124);
            this.btnRefer.Name = "btnRefer";
            this.btnRefer.Size = new Size(20, 20);
            this.btnRefer.TabIndex = 1;
            this.btnRefer.Text = "...";
            this.btnRefer.UseVisualStyleBackColor = true;
            this.btnRefer.Visible = false;
            this.btnRefer.Click += new EventHandler(this.btnRefer_Click);
            // 
            // openFileDialog
            // 
            this.openFileDialog.FileName = "mgc2fz.dll";
            this.openFileDialog.Filter = "FZ DLL Files (*.dll)|*.dll";
            this.openFileDialog.Title = "Hermit Crab - m.magic FZ dll";
            // 
            // frmTextBox
            // 
            this.AutoScaleMode = AutoScaleMode.None;
            this.ClientSize = new Size(494, 322);
            this.Controls.Add(this.btnRefer);
            this.Controls.Add(this.btnNext);
            this.Controls.Add(this.txbTextBox);
            this.Name = "frmTextBox";
            this.Text = "Manufacture";
            this.VisibleChanged += new EventHandler(this.frmTextBox_VisibleChanged);
            this.Controls.SetChildIndex(this.picStep, 0);
            this.Controls.SetChildIndex(this.btnReverse, 0);
            this.Controls.SetChildIndex(this.txbTextBox, 0);
            this.Controls.SetChildIndex(this.btnNext, 0);
            this.Controls.SetChildIndex(this.labMessage, 0);
            this.Controls.SetChildIndex(this.btnRefer, 0);
            ((ISupportInitialize)(this.picStep)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
