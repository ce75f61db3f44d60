/*
 * Runs the generation step as soon as the form is first shown. The native kmt library generates
 * the product keys and fills m_szID, reporting progress and checking the abort button through a
 * callback. Six output folders are then created, and the 32-bit and 64-bit library files are
 * copied into them, with identity inserted into some of the copies. Finally a text file is written
 * with the settings, the ID as a source-code array and the keys. The steps depend on their order:
 * MakeDirectory fills _outputPath and outputDirectory, which PutIdentity and SaveFile read. The
 * result goes into Program.behavior.errMessage and elapsedTime, and after one second a timer moves
 * on with ShowForm(1).
 */
namespace Sydemex
{
    using System;
    using System.Text;
    using System.Windows.Forms;
    using System.IO;
    using System.Globalization;
    using System.Diagnostics;

    #region UI
    public class frmExecuting1 : Sydemex.frmStep
    {
        #region [生成・破棄]
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.Button btnNext;
        private System.Windows.Forms.Timer timClose;
        private System.Windows.Forms.Label labStatus;
        public System.Windows.Forms.ProgressBar pgbGenerating;
        #endregion

        /// <summary>
        /// BIT32 and BIT64 pick the first index of PutIdentity's arrays. The other six constants
        /// index _outputPath, PLATFORM and PURPOUSE. PutIdentity also reuses the 32 names, with
        /// values 0 to 2, as the second index for both bitnesses.
        /// </summary>
        private const int BIT32 = 0;
        private const int BIT64 = 1;
        private const int INSIDE32 = 0;
        private const int OUTSIDE32 = 1;
        private const int INSTALLER32 = 2;
        private const int INSIDE64 = 3;
        private const int OUTSIDE64 = 4;
        private const int INSTALLER64 = 5;

        public override bool moveCursor
        {
            get
            {
                return true;
            }
        }

        /// <summary>
        /// PLATFORM and PURPOUSE run parallel to _outputPath. Entry i joins PLATFORM[i] and
        /// PURPOUSE[i]; for example, index 4 is OUTPUT_X64 followed by OUTPUT_OUTSIDE.
        /// </summary>
        private readonly string[] PLATFORM = new string[] {
                Sydemex.Properties.Resources.OUTPUT_X86,
                Sydemex.Properties.Resources.OUTPUT_X86,
                Sydemex.Properties.Resources.OUTPUT_X86,
                Sydemex.Properties.Resources.OUTPUT_X64,
                Sydemex.Properties.Resources.OUTPUT_X64,
                Sydemex.Properties.Resources.OUTPUT_X64
        };

        private readonly string[] PURPOUSE= new string[] {
                Sydemex.Properties.Resources.OUTPUT_INSIDE,
                Sydemex.Properties.Resources.OUTPUT_OUTSIDE,
                Sydemex.Properties.Resources.OUTPUT_INSTALLER,
                Sydemex.Properties.Resources.OUTPUT_INSIDE,
                Sydemex.Properties.Resources.OUTPUT_OUTSIDE,
                Sydemex.Properties.Resources.OUTPUT_INSTALLER
        };

        /// <summary>
        /// kmtGenerateKeys receives this buffer, and SaveFile writes out all 192 bytes of it.
        /// </summary>
        readonly byte[] m_szID = new byte[192];
        /// <summary>
        /// Every entry stays null until MakeDirectory runs.
        /// </summary>
        string[] _outputPath = new string[6];

        private string outputPath32inside
        {
            get { return _outputPath[INSIDE32]; }
            set { _outputPath[INSIDE32] = value; }
        }
        private string outputPath32outside
        {
            get { return _outputPath[OUTSIDE32]; }
            set { _outputPath[OUTSIDE32] = value; }
        }
        private string outputPath32installer
        {
            get { return _outputPath[INSTALLER32]; }
            set { _outputPath[INSTALLER32] = value; }
        }
        private string outputPath64inside
        {
            get { return _outputPath[INSIDE64]; }
            set { _outputPath[INSIDE64] = value; }
        }
        private string outputPath64outside
        {
            get { return _outputPath[OUTSIDE64]; }
            set { _outputPath[OUTSIDE64] = value; }
        }
        private string outputPath64installer
        {
            get { return _outputPath[INSTALLER64]; }
            set { _outputPath[INSTALLER64] = value; }
        }

        #region [生成・破棄]
        /// <summary>
        /// btnNext has no Click handler. During generation its window handle goes to the native
        /// side, which watches it in Progress.
        /// </summary>
        public frmExecuting1()
        {
            this.InitializeComponent();
            this.btnReverse.Visible = false;
            this.labMessage.Text = Sydemex.Properties.Resources.EXECUTING_MESSAGE;
            this.btnNext.Text = Sydemex.Properties.Resources.STEP_ABORT;
        }
        #endregion

        #region [初期化]
        public void InitializeForm()
        {
            // Always passes ORDER_SYDEMEX; this step has no other layout.
            this.SetImage(ORDER_SYDEMEX);
        }
        #endregion

        #region [実行（solving）]
        /// <summary>
        /// Everything runs on the UI thread inside this handler. The window stays responsive only
        /// through the kmtPeekMessage calls in Progress and SaveFile.
        /// </summary>
        private void frmExecuting_Shown(object sender, System.EventArgs e)
        {
            Stopwatch sw = new Stopwatch();
            sw.Start();
            try
            {
                // 0 means generation finished, and 1002 is the interrupted case. Any other code is
                // reported as a failure.
                int err_code = this.GenerateKeys();
                switch (err_code)
                {
                    // 処理終了
                    case 0:
                        // Folders are created only after generation succeeds, and PutIdentity
                        // depends on the paths stored here.
                        MakeDirectory();

                        // SaveFile runs only when PutIdentity returns 0, and its own return value
                        // is not checked. The negative codes each map to their own message
                        // resource.
                        err_code = this.PutIdentity();
                        switch (err_code)
                        {
                            case 0:
                                this.SaveFile();
                                Program.behavior.errMessage = Sydemex.Properties.Resources.ERR_SUCCESS;
                                break;
                            case -3000:
                                Program.behavior.errMessage = Sydemex.Properties.Resources.ERR_NON_INITIAL_STATE;
                                break;
                            case -4000:
                                Program.behavior.errMessage = Sydemex.Properties.Resources.ERR_RESOURCE_CRC;
                                break;
                            case -4001:
                                Program.behavior.errMessage = Sydemex.Properties.Resources.ERR_RESOURCE;
                                break;
                            case -4002:
                                Program.behavior.errMessage = Sydemex.Properties.Resources.ERR_LOAD;
                                break;
                            case -4003:
                                Program.behavior.errMessage = Sydemex.Properties.Resources.ERR_APPID_VERSION;
                                break;
                            default:
                                Program.behavior.errMessage = Sydemex.Properties.Resources.ERR_FAILURE;
                                break;
                        }
                        break;
                    // 処理中断
                    case 1002:
                        Program.behavior.errMessage = Sydemex.Properties.Resources.ERR_CANCEL;
                        break;
                    default:
                        Program.behavior.errMessage = Sydemex.Properties.Resources.ERR_FAILURE;
                        break;
                }
            }
            catch (Exception ex)
            {
                // Any exception lands here as its full text. Examples are File.Copy finding an
                // existing target file, or FileMode.CreateNew finding an existing key file; both
                // throw IOException.
                Program.behavior.errMessage =  ex.ToString();
            }
            // This runs whether the work succeeded, failed or threw, so the button is always
            // disabled before the timer starts.
            this.btnNext.Enabled = false;
            sw.Stop();
            // For 65.042 seconds this gives "01:05.042". Elapsed.Minutes leaves out whole hours,
            // so a run of 1 hour 2 minutes shows as "02:…".
            Program.behavior.elapsedTime = String.Format("{0:d2}:{1:d2}.{2:d3}",
                                            sw.Elapsed.Minutes, sw.Elapsed.Seconds, sw.Elapsed.Milliseconds);
            this.timClose.Enabled = true;
        }

        private void timerClose_Tick(object sender, EventArgs e)
        {
            // The timer is stopped first, so ShowForm(1) runs once rather than every second.
            this.timClose.Enabled = false;
            this.ShowForm(1);
        }

        private int GenerateKeys()
        {
            this.Cursor = Cursors.WaitCursor;
            this.labStatus.Text = Sydemex.Properties.Resources.EXECUTING_STATUS_GENERATING;

            PROGRESS cbtFunc = new PROGRESS(Progress);
            ProgressParams progressParams = default(ProgressParams);
            // Both handles go to the native side, which passes them back to Progress for each
            // callback.
            progressParams.HandleMain = this.Handle;
            progressParams.HandleButton = this.btnNext.Handle;
            int err_code = kmt.kmtGenerateKeys(Program.behavior.numberOfKeys, m_szID, cbtFunc, ref progressParams);
            this.Cursor = Cursors.Default;
            return err_code;
        }

        /// <summary>
        /// The native generator calls this during generation. It forwards the count to
        /// Program.RefleshExcuting1Form and pumps pending messages for the main window. It then
        /// hands kmtCaptureButton's result for the abort button back to the native caller.
        /// </summary>
        private static int Progress(int nCount, ref ProgressParams lpParams)
        {
            Program.RefleshExcuting1Form(nCount);
            kmt.kmtPeekMessage(lpParams.HandleMain);
            return kmt.kmtCaptureButton(lpParams.HandleMain, lpParams.HandleButton);
        }

        private void MakeDirectory()
        {
            // The OUTPUT_DIRECTORY format receives personalDirectory as {0}, manufacture as {1}
            // and productName as {2}.
            string directory = string.Format(Sydemex.Properties.Resources.OUTPUT_DIRECTORY,
                                            Program.behavior.personalDirectory, Program.behavior.manufacture,
                                            Program.behavior.productName);
            for (int i = 0; i < 6; i++)
            {
                // Paths are joined by plain concatenation, so any separators must come from the
                // resource strings.
                _outputPath[i] = directory + PLATFORM[i] + PURPOUSE[i];
                kmt.kmtMakeDirectory(_outputPath[i]);
            }
            // SaveFile writes the key file into this folder, and frmConditions displays it as the
            // output path.
            Program.behavior.outputDirectory = directory;
        }

        private int PutIdentity()
        {
            string[] source = new string[2] { "", "" };
            source[BIT32] = Program.behavior.currentDirectory + Sydemex.Properties.Resources.FZ_DLL_SOURCE32;
            source[BIT64] = Program.behavior.currentDirectory + Sydemex.Properties.Resources.FZ_DLL_SOURCE64;

            // The first index is the bitness and the second is inside, outside or installer.
            string[,] output = new string[2, 3] { { "", "", "" }, { "", "", "" } };
            output[BIT32, INSIDE32] = outputPath32inside + Sydemex.Properties.Resources.FZ_DLL_NAME;
            output[BIT32, OUTSIDE32] = outputPath32outside + Sydemex.Properties.Resources.FZ_DLL_NAME;
            output[BIT32, INSTALLER32] = outputPath32installer + Sydemex.Properties.Resources.FZ_INSTALLER_NAME;
            output[BIT64, INSIDE32] = outputPath64inside + Sydemex.Properties.Resources.FZ_DLL_NAME;
            output[BIT64, OUTSIDE32] = outputPath64outside + Sydemex.Properties.Resources.FZ_DLL_NAME;
            output[BIT64, INSTALLER32] = outputPath64installer + Sydemex.Properties.Resources.FZ_INSTALLER_NAME;
            // The loop always runs at least once, so the initial -1 is always replaced before the
            // return.
            int err_code = -1;
            // Both codes are reset so that a failed run never leaves values from an earlier run
            // for SaveFile to write.
            Program.behavior.magicCode32 = 0;
            Program.behavior.magicCode64 = 0;
            // Each bitness runs the same steps in turn. First the file is copied to the inside
            // folder, identity is inserted and the magic code is saved. Then a plain copy goes to
            // the outside folder, and a copy to the installer folder gets identity inserted. A
            // failing kmtPutIdentity breaks out at once, which skips the rest, including the whole
            // 64-bit pass.
            for (int i = BIT32; i <= BIT64; i++)
            {
                // ダイナミック用　nフォルダへファイルコピー
                System.IO.File.Copy(source[i], output[i, INSIDE32]);
                // ダイナミック用　nフォルダへアイデンティティ挿入
                uint magic_code = 1;
                // magic_code starts at 1 for each bitness and is passed by reference. Its value
                // after this call is what gets stored.
                err_code = kmt.kmtPutIdentity(output[i, INSIDE32],
                                                Program.behavior.manufacture, Program.behavior.productName,
                                                Program.behavior.hardware, Program.behavior.figures, ref magic_code);
                if (err_code != 0)
                {
                    break;
                }
                if (i == BIT32)
                {
                    Program.behavior.magicCode32 = magic_code;
                }
                else
                {
                    Program.behavior.magicCode64 = magic_code;
                }

                // ソースからoフォルダへコピー
                System.IO.File.Copy(source[i], output[i, OUTSIDE32]);

                // ソースからiフォルダへコピー
                System.IO.File.Copy(source[i], output[i, INSTALLER32]);
                // iフォルダへアイデンティティ挿入
                err_code = kmt.kmtPutIdentity(output[i, INSTALLER32],
                                                Program.behavior.manufacture, Program.behavior.productName,
                                                Program.behavior.hardware, Program.behavior.figures, ref magic_code);
                // The installer call receives the magic code left by the inside call. Whatever
                // this call leaves in magic_code is not stored.
                if (err_code != 0)
                {
                    break;
                }
            }
            return err_code;
        }

        private int SaveFile()
        {
            this.Cursor = Cursors.WaitCursor;
            this.labStatus.Text = Sydemex.Properties.Resources.EXECUTING_STATUS_SAVING;
            this.pgbGenerating.Value = 0;

            // 保存ファイル生成
            Program.behavior.fileName = string.Format("Product Keys [{0:s}-{1:s}].txt",
                                                            Program.behavior.manufacture, Program.behavior.productName);
            // CreateNew throws if a key file of that name already exists, and the Shown handler's
            // catch reports it. FileShare.None locks the file while it is being written.
            StreamWriter sw = new StreamWriter(
                                new FileStream(Program.behavior.outputDirectory + "\\" + Program.behavior.fileName,
                                                System.IO.FileMode.CreateNew, System.IO.FileAccess.Write, System.IO.FileShare.None));

            // ヘッダ情報
            sw.WriteLine(string.Format(Sydemex.Properties.Resources.SAVE_FILE_HEADER + "\r\n",
                                            Program.behavior.major, Program.behavior.minor,
                                            Sydemex.Properties.Resources.STEP_COPYRIGHT));
            // The invariant culture keeps the date format the same whatever the user's locale.
            sw.WriteLine(Sydemex.Properties.Resources.SAVE_FILE_DATE +
                                            DateTime.Now.ToString("G", DateTimeFormatInfo.InvariantInfo));

            // Ｑキーライブラリ情報
            int keyVersion = kmt.kmtGetVersionOfKey();
            // The version is split into tens and units: 23 gives 2 and 3.
            sw.WriteLine(string.Format(Sydemex.Properties.Resources.SAVE_FILE_KEY_VERSION,
                                       keyVersion / 10, keyVersion - ((keyVersion / 10) * 10) ));
            int mode = kmt.kmtGetFormatOfTime();
            string modeStr;
            // 1 writes "B" and 2 writes "C". Any other value writes "A".
            if (mode == 1)
                modeStr = "B";
            else if (mode == 2)
                modeStr = "C";
            else
                modeStr = "A";
            sw.WriteLine(Sydemex.Properties.Resources.SAVE_FILE_FORMAT_TIME + modeStr + "\r\n");

            // アイデンティティ
            sw.WriteLine(Sydemex.Properties.Resources.SAVE_FILE_MANUFACTURER + Program.behavior.manufacture);
            sw.WriteLine(Sydemex.Properties.Resources.SAVE_FILE_PRODUCT_NAME + Program.behavior.productName);
            // The hardware text is chosen here but written further down, after the magic codes and
            // the VSI line.
            string hard;
            if (Program.behavior.hardware == 2)
            {
                hard = Sydemex.Properties.Resources.SAVE_FILE_HARDWARE_HDD_AND_CPU;
            }
            else if (Program.behavior.hardware == 1)
            {
                hard = Sydemex.Properties.Resources.SAVE_FILE_HARDWARE_CPU;
            }
            else
            {
                hard = Sydemex.Properties.Resources.SAVE_FILE_HARDWARE_HDD;
            }

            // アプリケーション定数
            sw.WriteLine(Sydemex.Properties.Resources.SAVE_FILE_IDENTITY);
            sw.WriteLine(string.Format(
                Sydemex.Properties.Resources.SAVE_FILE_MAGIC_CODE_32, Program.behavior.magicCode32));
            sw.WriteLine(string.Format(
                Sydemex.Properties.Resources.SAVE_FILE_MAGIC_CODE_64, Program.behavior.magicCode64));
            sw.WriteLine(Sydemex.Properties.Resources.SAVE_VSI);
            sw.WriteLine(hard);
            string tool;
            if (Program.behavior.programingTool == 2)
            {
                tool = Sydemex.Properties.Resources.SAVE_FILE_VB;
            }
            else if (Program.behavior.programingTool == 1)
            {
                tool = Sydemex.Properties.Resources.SAVE_FILE_CS;
            }
            else
            {
                tool = Sydemex.Properties.Resources.SAVE_FILE_CPP;
            }

            sw.WriteLine(tool);
            sw.WriteLine(Sydemex.Properties.Resources.SAVE_FILE_NOTES +
                                            Program.behavior.notes + "\r\n");

            // アプリケーションＩＤ
            string[] str = new string[5];
            // strS collects one output line of the array. bitKey first holds the last ID index,
            // 191, and is later reused as the progress percentage.
            string strS = "";
            int bitKey = 191;
            // The three templates give a C# byte array for 1, a VB array with " _" line
            // continuations for 2, and a C array for any other value.
            if (Program.behavior.programingTool == 1)
            {
                str[0] = Sydemex.Properties.Resources.SAVE_FILE_APP_ID;
                str[1] = string.Format("byte[] id = new byte[{0:d}] {{\r\n", 192);
                str[2] = "0x{0:X2}";
                str[3] = "\r\n";
                str[4] = "\r\n};";
            }
            else if (Program.behavior.programingTool == 2)
            {
                str[0] = "'" + Sydemex.Properties.Resources.SAVE_FILE_APP_ID;
                str[1] = "Dim id() As Byte = {\r\n";
                str[2] = "&H{0:X2}";
                str[3] = " _\r\n";
                str[4] = " _\r\n}";
            }
            else
            {
                str[0] = Sydemex.Properties.Resources.SAVE_FILE_APP_ID;
                str[1] = string.Format("const unsigned char id[{0:d}] = {{\r\n", 192);
                str[2] = "0x{0:X2}";
                str[3] = "\r\n";
                str[4] = "\r\n};";
            }
            sw.WriteLine(str[0]);
            sw.Write(str[1]);
            // Each byte gets a comma except the last. A line is written after every 20 bytes, so
            // 192 bytes make nine full lines at i = 19, 39, …, 179. The last 12 bytes are written
            // at i = 191 without a line ending, and the closing template supplies it.
            for (int i = 0; i < 192; i++)
            {
                strS += string.Format(str[2], m_szID[i]);
                if (i != bitKey)
                {
                    strS += ",";
                }
                if ((i + 1) % 20 == 0)
                {
                    sw.Write(strS);
                    sw.Write(str[3]);
                    strS = "";
                }
                else if (i == bitKey)
                {
                    sw.Write(strS);
                }
            }
            sw.WriteLine(str[4]);
            // After the header and ID, the bar is set to 5 before the keys are written.
            this.pgbGenerating.Value = 5;

            // プロダクトキー
            int err = 0;
            int pos = 0;
            // The builder has capacity and maximum capacity 19 and is reused for every key.
            StringBuilder idKey = new StringBuilder(19, 19);
            sw.WriteLine("\r\n" + Sydemex.Properties.Resources.SAVE_FILE_PRODUCT_KEY);
            for (int i = 0; i < Program.behavior.numberOfKeys; i++)
            {
                // Once kmtGetKey returns 1000, no more calls are made and every remaining line
                // gets an empty key. Other non-zero codes do not stop later calls.
                if (err == 1000)
                {
                    idKey = new StringBuilder("", 1);
                }
                else
                {
                    err = kmt.kmtGetKey(idKey);       // 一応、念のために成功したか返却値を調べる
                }
                // Each line is the zero-based index, a tab and the key.
                sw.Write(string.Format("{0:d}\t{1:s}\r\n", i, idKey));

                // Traced with 250 keys: i = 25 gives 10, and the bar moves only when a new
                // multiple of 10 is reached, pumping messages at that point. i = 0 gives 0, which
                // equals pos, so nothing changes. The loop tops out below 100, and the line after
                // the loop sets 100. With 0 keys the loop is skipped, so no division happens.
                bitKey = 100 * i / Program.behavior.numberOfKeys;
                if (bitKey != pos && bitKey % 10 == 0)
                {
                    pos = bitKey;
                    this.pgbGenerating.Value = bitKey;
                    kmt.kmtPeekMessage(this.Handle);
                }
            }
            // Closing the writer flushes it and closes the FileStream it wraps.
            sw.Close();

            this.pgbGenerating.Value = 100;
            this.Cursor = Cursors.Default;
            // Always returns 0. Errors here surface only as exceptions.
            return 0;
        }
        #endregion
        

        #region [Windows フォーム デザイナで生成] 
        /// <summary>
        /// components owns timClose, so disposing the form here also disposes the timer.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && this.components != null)
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// timClose is created in the components container with a 1000 ms interval. Shown is wired
        /// here, but btnNext gets no Click handler.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.btnNext = new System.Windows.Forms.Button();
            this.timClose = new System.Windows.Forms.Timer(this.components);
            this.labStatus = new System.Windows.Forms.Label();
            this.pgbGenerating = new System.Windows.Forms.ProgressBar();
            this.SuspendLayout();
            // 
            // labMessage 
            // 
            this.labMessage.Text = "";
            // 
            // btnReverse 
            // 
            this.btnReverse.Text = "< 戻る (&P)";
            // 
            // btnNext 
            // 
            this.btnNext.Location = new System.Drawing.Point(395, 285);
            this.btnNext.Name = "btnNext";
            this.btnNext.Size = new System.Drawing.Size(80, 25);
            this.btnNext.TabIndex = 1;
            this.btnNext.Text = ">>";
            this.btnNext.UseVisualStyleBackColor = true;
            // 
            // timClose 
            // 
            this.timClose.Interval = 1000;
            this.timClose.Tick += new System.EventHandler(this.timerClose_Tick);
            // 
            // labStatus 
            // 
            this.labStatus.AutoSize = true;
            this.labStatus.Location = new System.Drawing.Point(20, 120);
            this.labStatus.Name = "labStatus";
            this.labStatus.Size = new System.Drawing.Size(35, 12);
            this.labStatus.TabIndex = 28;
            this.labStatus.Text = "label1";
            // 
            // pgbGenerating 
            // 
            this.pgbGenerating.Location = new System.Drawing.Point(22, 160);
            this.pgbGenerating.Name = "pgbGenerating";
            this.pgbGenerating.Size = new System.Drawing.Size(453, 11);
            this.pgbGenerating.TabIndex = 46;
            // 
            // frmExecuting1 
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(494, 322);
            this.Controls.Add(this.labStatus);
            this.Controls.Add(this.btnNext);
            this.Controls.Add(this.pgbGenerating);
            this.Name = "frmExecuting1";
            this.Text = "Excuting";
            this.Shown += new System.EventHandler(this.frmExecuting_Shown);
            this.Controls.SetChildIndex(this.btnReverse, 0);
            this.Controls.SetChildIndex(this.pgbGenerating, 0);
            this.Controls.SetChildIndex(this.btnNext, 0);
            this.Controls.SetChildIndex(this.labStatus, 0);
            this.Controls.SetChildIndex(this.labMessage, 0);
            this.ResumeLayout(false);
            this.PerformLayout();
        }
        #endregion
    }
    #endregion
}
