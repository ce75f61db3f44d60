/*
 * Runs one processing step on a wizard page: once the form is shown, a 300 ms timer starts the
 * work, which creates the output directory, copies Program.behavior.copySource to destination and
 * passes the behavior values to kmt.kmtMoveIdentity. The returned number, or an exception's text,
 * becomes Program.behavior.errMessage. The progress bar moves to 15, then 30, then 100, and a 1000
 * ms timer then calls ShowForm(1). All inputs and the result travel through the shared
 * Program.behavior object.
 */
using System;
using System.IO;
using System.Windows.Forms;

namespace Sydemex
{
	/// <summary> 
	///	「実行中」フォーム 
	/// </summary>
	public class frmExecuting2 : frmStep
	{
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components;
		public ProgressBar pgbGenerating;
		private System.Windows.Forms.Timer timClose;
		private System.Windows.Forms.Timer timLoad;

		/// <summary>
		/// カーソル扱いのため、オーバーライド
		/// </summary>
		public override bool moveCursor {
			get { return true; }
		}

		//====================================================
		// クラス初期化関連
		//====================================================
		
		/// <summary>
		/// コンストラクタ
		/// </summary>
		public frmExecuting2()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();

			this.labMessage.Text = global::Sydemex.Properties.Resources.EXCUTING_MESSAGE;
			// The back button is hidden, so this step offers no way back while the work runs.
			this.btnReverse.Visible = false;
		}
		
		/// <summary>
		/// フォームの初期化を行う
		/// </summary>
		public void InitializeForm()
		{
			// The image is fixed to ORDER_HERMITCRAB whatever path led to this page.
			SetImage(ORDER_HERMITCRAB);
		}
		
		//====================================================
		// イベント関連
		//====================================================
		
		/// <summary>
		/// フォームに表示された後の処理
		/// </summary>
		/// <param name="sender">呼び出し側オブジェクト</param>
		/// <param name="e">イベント情報</param>
		private void frmExecuting2_Shown(object sender, System.EventArgs e)
		{
			this.pgbGenerating.Value = 15;

			// The work is deferred to timLoad rather than run here, so the form and its 15% bar
			// are painted before the blocking calls start.
			this.timLoad.Enabled = true;
		}

		/// <summary>
		/// 読み込みタイマーが呼ばれたときの処理
		/// </summary>
		/// <param name="sender">呼出し元オブジェクト</param>
		/// <param name="e">イベント情報</param>
		private void timLoad_Tick(object sender, System.EventArgs e)
		{
			this.Cursor = Cursors.WaitCursor;

			try
			{
				// Disabled first because a Windows Forms timer keeps firing every 300 ms while
				// enabled; without this the copy and the kmt call would run again on later ticks.
				this.timLoad.Enabled = false;

				this.pgbGenerating.Value = 30;

				kmt.kmtMakeDirectory (Program.behavior.outputDirectory);

				// File.Copy without an overwrite flag throws if destination already exists, and
				// that lands in the catch below.
				File.Copy(Program.behavior.copySource ,Program.behavior.destination);

				int errorNumber = kmt.kmtMoveIdentity (Program.behavior.source,
												Program.behavior.destination ,
												Program.behavior.magicCode,
												Program.behavior.manufacture,
												Program.behavior.productName,
												Program.behavior.productKey);

				// Only a nonzero result removes the destination; on 0 it is kept.
				if (errorNumber != 0) {
					kmt.kmtDeleteFileAndDirectory(Program.behavior.destination);
				}

				SetErrMessage (errorNumber);
			}
			catch ( Exception ex )
			{
				// An exception skips SetErrMessage and the cleanup above, so errMessage holds the
				// full exception text, stack trace included.
				Program.behavior.errMessage = ex.ToString();
			}

			//プログレスバーを１００％の状態に
			this.pgbGenerating.Value = 100;

			//クローズタイマーを有効にして終了
			this.timClose.Enabled = true;

			// カーソルを元に戻す
			this.Cursor = Cursors.Default;
		}

		/// <summary>
		/// クローズタイマーが呼ばれたときの処理
		/// </summary>
		/// <param name="sender">呼出し元オブジェクト</param>
		/// <param name="e">イベント情報</param>
		private void timClose_Tick(object sender, System.EventArgs e)
		{
			// Disabled before moving on so the 1000 ms timer fires only once.
			this.timClose.Enabled = false;
			
			//「終了」フォームへ
			ShowForm(1);
		}
		
		//====================================================
		// ライブラリ関連
		//====================================================
		
		/// <summary>
		/// エラーコードに対応したエラーメッセージをセットする
		/// </summary>
		/// <param name="errorNumber">エラー番号</param>
		private void SetErrMessage (Int32 errorNumber)
		{
			// Maps the code returned by kmt.kmtMoveIdentity to a resource string. For example,
			// -3103 gets the same ERR_PRODUCTNAME text as -3102, and any value not listed, such as
			// -1, gets ERR_OTHER.
			switch ( errorNumber )
			{
			case 0:
					Program.behavior.errMessage = global::Sydemex.Properties.Resources.ERR_SUCCESS;
					break;

			case 4000:
					Program.behavior.errMessage = global::Sydemex.Properties.Resources.ERR_INITIAL_STATE;
					break;

			case -3000:
					Program.behavior.errMessage = global::Sydemex.Properties.Resources.ERR_NON_INITIAL_STATE;
					break;

			case -3100:
					Program.behavior.errMessage = global::Sydemex.Properties.Resources.ERR_SOURCE_DLL_VERSION;
					break;

			case -3101:
					Program.behavior.errMessage = global::Sydemex.Properties.Resources.ERR_DESTINATION_DLL_VERSION;
					break;

			case -3102:
			case -3103:
					Program.behavior.errMessage = global::Sydemex.Properties.Resources.ERR_PRODUCTNAME;
					break;

			case -3104:
					Program.behavior.errMessage = global::Sydemex.Properties.Resources.ERR_PRODUCT_KEY;
					break;
					
			case -3105:
					Program.behavior.errMessage = global::Sydemex.Properties.Resources.ERR_LOAD;
					break;

			case -4003:
					Program.behavior.errMessage = global::Sydemex.Properties.Resources.ERR_APPID_VERSION;
					break;
					
			case -4000:
					Program.behavior.errMessage = global::Sydemex.Properties.Resources.ERR_RESOURCE_CRC;
					break;
					
			case -4001:
					Program.behavior.errMessage = global::Sydemex.Properties.Resources.ERR_RESOURCE;
					break;
					
			case -4002:
					Program.behavior.errMessage = global::Sydemex.Properties.Resources.ERR_FILE;
					break;
					
			default:
					Program.behavior.errMessage = global::Sydemex.Properties.Resources.ERR_OTHER;
					break;
			}
		}

		/// <summary>
		/// リソースの後始末を行う
		/// </summary>
		/// <param name="disposing">アンマネージドリソースが破棄される場合は true、破棄されない場合は false。</param>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if (components != null) 
				{
					// components holds both timers, so disposing it also disposes timLoad and
					// timClose.
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			this.pgbGenerating = new System.Windows.Forms.ProgressBar();
			this.timClose = new System.Windows.Forms.Timer(this.components);
			this.timLoad = new System.Windows.Forms.Timer(this.components);
			this.SuspendLayout();
			// btnReverse
			this.btnReverse.Text = "< 戻る (&P)";
			// pgbGenerating
			this.pgbGenerating.Location = new System.Drawing.Point(20, 156);
			this.pgbGenerating.Name = "pgbGenerating";
			this.pgbGenerating.Size = new System.Drawing.Size(453, 11);
			this.pgbGenerating.TabIndex = 0;
			// timClose
			this.timClose.Interval = 1000;
			this.timClose.Tick += new System.EventHandler(this.timClose_Tick);
			// timLoad
			this.timLoad.Interval = 300;
			this.timLoad.Tick += new System.EventHandler(this.timLoad_Tick);
			// frmExecuting2
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
			this.ClientSize = new System.Drawing.Size(494, 322);
			this.Controls.Add(this.pgbGenerating);
			this.Name = "frmExecuting2";
			this.Shown += new System.EventHandler(this.frmExecuting2_Shown);
			this.Controls.SetChildIndex(this.labMessage, 0);
			this.Controls.SetChildIndex(this.btnReverse, 0);
			this.Controls.SetChildIndex(this.pgbGenerating, 0);
			this.ResumeLayout(false);
			this.PerformLayout();

		}
		#endregion
	}
}
