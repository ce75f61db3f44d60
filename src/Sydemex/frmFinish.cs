/*
 * Shows the wizard's final page. On Load it fills its labels with the output directory, a fixed
 * file name, the result text in Program.behavior.errMessage and, unless the order is
 * ORDER_HERMITCRAB, the elapsed time. Its button, which is also the accept button, calls
 * ShowForm(1).
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Sydemex
{
	/// <summary>
	/// 「終了」フォーム
	/// </summary>
	public class frmFinish : frmStep
	{
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

		private System.Windows.Forms.Button btnNext;
		private System.Windows.Forms.Label labResult1;
		private System.Windows.Forms.Label labFileName;
		private System.Windows.Forms.Label labElapsedTime;
		private System.Windows.Forms.Label labDirectory0;
		private System.Windows.Forms.Label labResult0;
		private System.Windows.Forms.Label labDirectory1;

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
		public frmFinish()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();

			// Back is hidden, so the finished step cannot be undone from here.
			this.btnReverse.Visible = false;

			this.labMessage.Text = global::Sydemex.Properties.Resources.FINISH_MESSAGE;
			this.btnNext.Text = global::Sydemex.Properties.Resources.STEP_FINISHED;
		}

		/// <summary>
		/// フォームの初期化を行う
		/// </summary>
		/// <param name="orderContent">発注元</param>
		public void InitializeForm(int orderContent)
		{
			// orderContent only picks the image here; the elapsed-time choice in Load reads the
			// order field instead.
			SetImage(orderContent);
		}
		
		//====================================================
		// イベント関連
		//====================================================
		
		/// <summary>
		/// フォームロード時の処理
		/// </summary>
		/// <param name="sender">呼び出し側オブジェクト</param>
		/// <param name="e">イベント情報</param>
		private void frmFinish_Load(object sender, System.EventArgs e)
		{
			labDirectory0.Text = global::Sydemex.Properties.Resources.FINISH_DIRECTORY;
			// These labels are filled only when Load fires; later changes to Program.behavior do
			// not update them.
			labDirectory1.Text = Program.behavior.outputDirectory;
			// The file name comes from the PRODUCT_FZ_DLL resource, not from
			// Program.behavior.destination.
			this.labFileName.Text = global::Sydemex.Properties.Resources.FINISH_FILE_NAEM + global::Sydemex.Properties.Resources.PRODUCT_FZ_DLL;

			labResult0.Text = global::Sydemex.Properties.Resources.FINISH_RESULT;
			// errMessage is the text frmExecuting2 stored: either a mapped resource message or an
			// exception's full text.
			labResult1.Text = Program.behavior.errMessage;

			// When order is ORDER_HERMITCRAB, the elapsed-time line is emptied instead of showing
			// behavior.elapsedTime.
			if (order == ORDER_HERMITCRAB)
			{
				labElapsedTime.Text = "";
			}
			else
			{
				labElapsedTime.Text = global::Sydemex.Properties.Resources.FINISH_ELAPESED_TIME + Program.behavior.elapsedTime;
			}
		}

		/// <summary>
		/// 「次へ」ボタンをクリックする
		/// </summary>
		/// <param name="sender">呼出し元オブジェクト</param>
		/// <param name="e">イベント情報</param>
		private void btnNext_Click(object sender, System.EventArgs e)
		{
			// With AcceptButton set to btnNext, pressing Enter triggers this too.
			ShowForm(1);
		}

		/// <summary>
		/// リソースの後始末を行う
		/// </summary>
		/// <param name="disposing">アンマネージドリソースが破棄される場合は true、破棄されない場合は false。</param>
		protected override void Dispose(bool disposing)
		{
			if(disposing)
			{
				if(components != null)
				{
					// components is never assigned in this class, so it stays null and this call
					// is skipped.
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.btnNext = new System.Windows.Forms.Button();
			this.labResult1 = new System.Windows.Forms.Label();
			this.labFileName = new System.Windows.Forms.Label();
			this.labElapsedTime = new System.Windows.Forms.Label();
			this.labDirectory0 = new System.Windows.Forms.Label();
			this.labResult0 = new System.Windows.Forms.Label();
			this.labDirectory1 = new System.Windows.Forms.Label();
			((System.ComponentModel.ISupportInitialize)(this.picStep)).BeginInit();
			this.SuspendLayout();
			// labMessage
			this.labMessage.Text = "";
			// btnNext
			this.btnNext.Location = new System.Drawing.Point(395, 285);
			this.btnNext.Name = "btnNext";
			this.btnNext.Size = new System.Drawing.Size(80, 25);
			this.btnNext.TabIndex = 101;
			this.btnNext.Text = ">>";
			this.btnNext.UseVisualStyleBackColor = true;
			this.btnNext.Click += new System.EventHandler(this.btnNext_Click);
			// labResult1
			this.labResult1.AutoEllipsis = true;
			this.labResult1.Location = new System.Drawing.Point(68, 180);
			this.labResult1.Name = "labResult1";
			this.labResult1.Size = new System.Drawing.Size(412, 96);
			this.labResult1.TabIndex = 37;
			this.labResult1.Text = "Result";
			// labFileName
			this.labFileName.AutoEllipsis = true;
			this.labFileName.Location = new System.Drawing.Point(20, 148);
			this.labFileName.Name = "labFileName";
			this.labFileName.Size = new System.Drawing.Size(455, 12);
			this.labFileName.TabIndex = 39;
			this.labFileName.Text = "・File Name：";
			// labElapsedTime
			this.labElapsedTime.AutoSize = true;
			this.labElapsedTime.Location = new System.Drawing.Point(20, 164);
			this.labElapsedTime.Name = "labElapsedTime";
			this.labElapsedTime.Size = new System.Drawing.Size(83, 12);
			this.labElapsedTime.TabIndex = 40;
			this.labElapsedTime.Text = "・Elapsed time：";
			// labDirectory0
			this.labDirectory0.Location = new System.Drawing.Point(20, 120);
			this.labDirectory0.Name = "labDirectory0";
			this.labDirectory0.Size = new System.Drawing.Size(66, 12);
			this.labDirectory0.TabIndex = 41;
			this.labDirectory0.Text = "・Directory：";
			// labResult0
			this.labResult0.AutoSize = true;
			this.labResult0.Location = new System.Drawing.Point(20, 180);
			this.labResult0.Name = "labResult0";
			this.labResult0.Size = new System.Drawing.Size(50, 12);
			this.labResult0.TabIndex = 42;
			this.labResult0.Text = "・Result：";
			// labDirectory1
			this.labDirectory1.AutoEllipsis = true;
			this.labDirectory1.Location = new System.Drawing.Point(82, 120);
			this.labDirectory1.Name = "labDirectory1";
			this.labDirectory1.Size = new System.Drawing.Size(388, 24);
			this.labDirectory1.TabIndex = 201;
			this.labDirectory1.Text = "C\\Key\\test";
			// frmFinish
			this.AcceptButton = this.btnNext;
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(494, 322);
			this.Controls.Add(this.labDirectory1);
			this.Controls.Add(this.labResult0);
			this.Controls.Add(this.labDirectory0);
			this.Controls.Add(this.labElapsedTime);
			this.Controls.Add(this.labFileName);
			this.Controls.Add(this.labResult1);
			this.Controls.Add(this.btnNext);
			this.Name = "frmFinish";
			this.Text = "Finish";
			this.Load += new System.EventHandler(this.frmFinish_Load);
			this.Controls.SetChildIndex(this.picStep, 0);
			this.Controls.SetChildIndex(this.btnReverse, 0);
			this.Controls.SetChildIndex(this.btnNext, 0);
			this.Controls.SetChildIndex(this.labResult1, 0);
			this.Controls.SetChildIndex(this.labFileName, 0);
			this.Controls.SetChildIndex(this.labElapsedTime, 0);
			this.Controls.SetChildIndex(this.labDirectory0, 0);
			this.Controls.SetChildIndex(this.labResult0, 0);
			this.Controls.SetChildIndex(this.labMessage, 0);
			this.Controls.SetChildIndex(this.labDirectory1, 0);
			((System.ComponentModel.ISupportInitialize)(this.picStep)).EndInit();
			this.ResumeLayout(false);
			this.PerformLayout();

		}
		#endregion
	}
}
