/*
 * Implements one wizard page reused for several questions, picked by the purpose constant passed
 * to the constructor: HARDWARE, TOOL, ORDER, HIS_PURPOSE or FIGURES, with any other value handled
 * as FIGURES. The constructor sets the message, button captions and image. InitializeForm
 * re-selects radButton1 each time the page is prepared. On Next, btnNext_Click turns the checked
 * button into a value in Program.behavior (for ORDER, into a call to frmMain.InitializeForms) and
 * then calls ShowForm with the number of steps to advance. Only HARDWARE and TOOL show radButton3.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Sydemex
{
	/// <summary>
	/// ラジオボタンを持つ共通部品フォーム
	/// </summary>
	public class frmRadioButtons : frmStep
	{
		#region 定数宣言
		
		/// <summary>
		/// ハードウェア情報
		/// </summary>
		/// <remarks>
		/// 当フォームの目的
		/// </remarks>
		public const int HARDWARE = 0;

		/// <summary>
		/// 数
		/// </summary>
		/// <remarks>
		/// 当フォームの目的
		/// </remarks>
		public const int FIGURES = 1;

		/// <summary>
		/// 利用方法
		/// </summary>
		/// <remarks>
		/// 当フォームの目的
		/// </remarks>
		public const int HIS_PURPOSE = 2;

		/// <summary>
		/// 発注先
		/// </summary>
		/// <remarks>
		/// 当フォームの目的
		/// </remarks>
		public const int ORDER = 4;

		/// <summary>
		/// 利用ツール
		/// </summary>
		/// <remarks>
		/// 当フォームの目的
		/// </remarks>
		public const int TOOL = 5;

		/// <summary>
		/// FieldContent の 数 ラジオボタン インデックス
		/// </summary>
		private const int FIGURE_16 = 0;
		
		/// <summary>
		/// FieldContent の 数 ラジオボタン インデックス
		/// </summary>
		private const int FIGURE_18 = 1;

		#endregion

		/// <summary>
		/// Holds the constructor's purpose value, which InitializeForm and btnNext_Click read again
		/// to pick their branch.
		/// </summary>
		private int myPurpose;

		/// <summary>
		/// 鍵数
		/// </summary>
		private int[] numberOfKeys;

		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;
		
		private System.Windows.Forms.Button btnNext;
		private System.Windows.Forms.Panel panel1;
		private System.Windows.Forms.RadioButton radButton2;
		private System.Windows.Forms.RadioButton radButton1;
		private System.Windows.Forms.RadioButton radButton3;

		/// <summary>
		/// カーソル扱いのため、オーバーライド
		/// </summary>
		public override bool moveCursor {
			get { return false; }
		}

		//====================================================
		// クラス初期化関連
		//====================================================

		/// <summary>
		/// コンストラクタ
		/// </summary>
		/// <param name="purpose">フォームの目的</param>
		public frmRadioButtons(int purpose)
		{
			// Stays ORDER_UNKNOWN for the figures branch, which sets no image; InitializeForm(int)
			// later applies the real one.
			int	imageNumber = ORDER_UNKNOWN;

			myPurpose = purpose;

			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();

			switch (purpose) {
			case HARDWARE:
				this.labMessage.Text = global::Sydemex.Properties.Resources.HARDWARE_MESSAGE;
				this.radButton3.Text = global::Sydemex.Properties.Resources.HARDWARE_HDD_AND_CPU;
				this.radButton2.Text = global::Sydemex.Properties.Resources.HARDWARE_CPU;
				this.radButton1.Text = global::Sydemex.Properties.Resources.HARDWARE_HDD;
				imageNumber = ORDER_SYDEMEX;
				break;
			case TOOL:
				this.labMessage.Text = global::Sydemex.Properties.Resources.TOOL_MESSAGE;
				this.radButton3.Text = global::Sydemex.Properties.Resources.TOOL_RAD_VB;
				this.radButton2.Text = global::Sydemex.Properties.Resources.TOOL_RAD_CS;
				this.radButton1.Text = global::Sydemex.Properties.Resources.TOOL_RAD_C;
				imageNumber = ORDER_SYDEMEX;
				break;
			case ORDER:
				this.labMessage.Text = global::Sydemex.Properties.Resources.ORDER_MESSAGE;
				// Hiding radButton3 leaves two choices; btnNext_Click never reads it for ORDER or
				// HIS_PURPOSE.
				this.radButton3.Visible = false;
				this.radButton2.Text = global::Sydemex.Properties.Resources.ORDER_RAD_HERMITCRAB;
				this.radButton1.Text = global::Sydemex.Properties.Resources.ORDER_RAD_SYDEMEX;
				imageNumber = ORDER_UNKNOWN;
				break;
			case HIS_PURPOSE:
				this.labMessage.Text = global::Sydemex.Properties.Resources.HIS_PURPOSE_MESSAGE;
				this.radButton3.Visible = false;
				this.radButton2.Text = global::Sydemex.Properties.Resources.HIS_PURPOSE_RAD_INSTALLER;
				this.radButton1.Text = global::Sydemex.Properties.Resources.HIS_PURPOSE_RAD_NORMAL;
				imageNumber = ORDER_HERMITCRAB;
				break;
			default:
				this.labMessage.Text = global::Sydemex.Properties.Resources.FIGURES_MESSAGE_1;
				this.radButton3.Visible = false;
				this.radButton2.Text = global::Sydemex.Properties.Resources.FIGURES_RAD_FIGURE1;
				this.radButton1.Text = global::Sydemex.Properties.Resources.FIGURES_RAD_FIGURE0;

				// DLL内部鍵数の取得
				this.numberOfKeys = new Int32[2];
				kmt.kmtGetCountNumber(-1);
				kmt.kmtGetCountNumber(1);
				// Only the third and fourth return values are kept: FIGURE_16 gets the third and
				// FIGURE_18 the fourth, while the first two are dropped. numberOfKeys is allocated
				// only in this branch, and btnNext_Click reads it only in its matching default
				// branch.
				this.numberOfKeys[FIGURE_16] = kmt.kmtGetCountNumber(1);
				this.numberOfKeys[FIGURE_18] = kmt.kmtGetCountNumber(1);
				break;
			}

			SetImage(imageNumber);

			this.btnNext.Text = global::Sydemex.Properties.Resources.STEP_NEXT;
		}
		
		/// <summary>
		/// フォームの初期化を行う
		/// </summary>
		/// <param name="orderContent">フォーム引継ぎ元</param>
		public void InitializeForm(int orderContent)
		{
			// Only the FIGURES page adapts to the caller: the message switches to
			// FIGURES_MESSAGE_2 when orderContent is ORDER_HERMITCRAB, and the image follows
			// orderContent. For other purposes, orderContent is ignored.
			if (myPurpose == FIGURES) {
				if (orderContent == ORDER_HERMITCRAB) {
					this.labMessage.Text = global::Sydemex.Properties.Resources.FIGURES_MESSAGE_2;
				}
				else {
					this.labMessage.Text = global::Sydemex.Properties.Resources.FIGURES_MESSAGE_1;
				}
				
				reverse = -1;

				SetImage(orderContent);
			}

			// Re-checking radButton1 resets any earlier choice, since the three buttons share
			// panel1 and form one group.
			this.radButton1.Checked = true;
		}
		
		/// <summary>
		/// フォームの初期化を行う
		/// </summary>
		public void InitializeForm()
		{
			this.radButton1.Checked = true;
		}
		
		//====================================================
		// イベント関連
		//====================================================

		/// <summary>
		/// 「次へ」ボタンをクリックする
		/// </summary>
		/// <param name="sender">呼出し元オブジェクト</param>
		/// <param name="e">イベント情報</param>
		private void btnNext_Click(object sender, System.EventArgs e)
		{
			//移動先のフォーム
			int steps = 1;

			switch (myPurpose) {
			case HARDWARE:
				// Maps the checked button to 0, 1 or 2: radButton3 gives 2, radButton2 gives 1,
				// and radButton1 (or none) gives 0.
				if ( this.radButton3.Checked )
				{
					Program.behavior.hardware = 2;
				}
				else if ( this.radButton2.Checked )
				{
					Program.behavior.hardware = 1;
				}
				else 
				{
					Program.behavior.hardware = 0;
				}
				break;
				
			case TOOL:
				if ( this.radButton3.Checked )
				{
					Program.behavior.programingTool = 2;
				}
				else if ( this.radButton2.Checked )
				{
					Program.behavior.programingTool = 1;
				}
				else 
				{
					Program.behavior.programingTool = 0;
				}
				break;
				
			case ORDER:
				// Assumes the page is hosted directly in frmMain; any other parent makes this cast
				// throw.
				frmMain mainForm = (frmMain)this.Parent;

				if ( this.radButton2.Checked)
				{
					// radButton2 selects the ORDER_HERMITCRAB path and radButton1 the
					// ORDER_SYDEMEX path, passed to frmMain.InitializeForms.
					mainForm.InitializeForms(ORDER_HERMITCRAB);
				}
				else
				{
					mainForm.InitializeForms(ORDER_SYDEMEX);
				}
				break;
				
			case HIS_PURPOSE:
				// magicCode is reset on each Next from this page, before the choice is read.
				Program.behavior.magicCode = 0;		// clear

				if ( this.radButton2.Checked ) {
					// インストーラーで利用
					Program.behavior.hisPurpose = 1;

					// 次へ進むフォームに、インストーラー設定画面を指定する
					steps = 2;
				}
				else {
					// 通常製品で利用
					Program.behavior.hisPurpose = 0;
				}
				break;

			default:
				// radButton2 stores figures 18 with the count read for FIGURE_18; otherwise it
				// stores 16 with the FIGURE_16 count.
				if ( this.radButton2.Checked ) {
					Program.behavior.figures = 18;
					Program.behavior.numberOfKeys = this.numberOfKeys[FIGURE_18];
				}
				else 
				{
					Program.behavior.figures = 16;
					Program.behavior.numberOfKeys = this.numberOfKeys[FIGURE_16];
				}
				break;
			}
			
			//「steps」先のフォームへ
			ShowForm(steps);
		}
		
		/// <summary>
		/// リソースの後始末を行う
		/// </summary>
		/// <param name="disposing">アンマネージドリソースが破棄される場合は true、破棄されない場合は false。</param>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
				{
					// components is never assigned here, so it stays null and disposal falls
					// through to the base.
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
			this.btnNext = new System.Windows.Forms.Button();
			this.panel1 = new System.Windows.Forms.Panel();
			this.radButton3 = new System.Windows.Forms.RadioButton();
			this.radButton2 = new System.Windows.Forms.RadioButton();
			this.radButton1 = new System.Windows.Forms.RadioButton();
			((System.ComponentModel.ISupportInitialize)(this.picStep)).BeginInit();
			this.panel1.SuspendLayout();
			this.SuspendLayout();
			// btnNext
			this.btnNext.Location = new System.Drawing.Point(395, 285);
			this.btnNext.Name = "btnNext";
			this.btnNext.Size = new System.Drawing.Size(80, 25);
			this.btnNext.TabIndex = 101;
			this.btnNext.Text = ">>";
			this.btnNext.UseVisualStyleBackColor = true;
			this.btnNext.Click += new System.EventHandler(this.btnNext_Click);
			// panel1
			this.panel1.Controls.Add(this.radButton3);
			this.panel1.Controls.Add(this.radButton2);
			this.panel1.Controls.Add(this.radButton1);
			this.panel1.Location = new System.Drawing.Point(20, 120);
			this.panel1.Name = "panel1";
			this.panel1.Size = new System.Drawing.Size(454, 62);
			this.panel1.TabIndex = 0;
			this.panel1.TabStop = true;
			// radButton3
			this.radButton3.AutoSize = true;
			this.radButton3.Location = new System.Drawing.Point(0, 40);
			this.radButton3.Name = "radButton3";
			this.radButton3.Size = new System.Drawing.Size(54, 16);
			this.radButton3.TabIndex = 3;
			this.radButton3.Text = "radio3";
			this.radButton3.UseVisualStyleBackColor = true;
			// radButton2
			this.radButton2.AutoSize = true;
			this.radButton2.Location = new System.Drawing.Point(0, 20);
			this.radButton2.Name = "radButton2";
			this.radButton2.Size = new System.Drawing.Size(54, 16);
			this.radButton2.TabIndex = 2;
			this.radButton2.Text = "radio2";
			this.radButton2.UseVisualStyleBackColor = true;
			// radButton1
			this.radButton1.AutoSize = true;
			this.radButton1.Checked = true;
			this.radButton1.Location = new System.Drawing.Point(0, 0);
			this.radButton1.Name = "radButton1";
			this.radButton1.Size = new System.Drawing.Size(54, 16);
			this.radButton1.TabIndex = 1;
			this.radButton1.TabStop = true;
			this.radButton1.Text = "radio1";
			this.radButton1.UseVisualStyleBackColor = true;

			// frmRadioButtons
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
			this.ClientSize = new System.Drawing.Size(494, 322);
			this.Controls.Add(this.panel1);
			this.Controls.Add(this.btnNext);
			this.Name = "frmRadioButtons";
			this.Controls.SetChildIndex(this.picStep, 0);
			this.Controls.SetChildIndex(this.labMessage, 0);
			this.Controls.SetChildIndex(this.btnReverse, 0);
			this.Controls.SetChildIndex(this.btnNext, 0);
			this.Controls.SetChildIndex(this.panel1, 0);
			((System.ComponentModel.ISupportInitialize)(this.picStep)).EndInit();
			this.panel1.ResumeLayout(false);
			this.panel1.PerformLayout();
			this.ResumeLayout(false);
			this.PerformLayout();
		}
		#endregion
	}
}
