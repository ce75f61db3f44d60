/*
 * A wizard step that shows the settings held in Program.behavior before the user moves on. The
 * constructor builds the controls, saves the designer geometry of the eighth-row labels and
 * relabels the forward button. InitializeForm then chooses the layout, the message and the step
 * image. Each time the form becomes visible, the VisibleChanged handler refills the label texts
 * from Program.behavior, so edits made on earlier steps show up on every visit. The layout follows
 * the orderContent argument, but the texts follow the inherited order value. The forward button
 * leaves the step through ShowForm(1).
 */
namespace Sydemex
{
    using System;
    using System.Windows.Forms;

    #region UI
    /// <summary>
    /// Wizard step that shows the chosen settings before running. It has two layouts, selected by
    /// InitializeForm: ORDER_HERMITCRAB for the output conditions and anything else for the
    /// operating conditions.
    /// </summary>
    public class frmConditions : Sydemex.frmStep
    {
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.Button btnNext;
        private System.Windows.Forms.Label labCondition3;
        private System.Windows.Forms.Label labCondition4;
        private System.Windows.Forms.Label labCondition5;
        private System.Windows.Forms.Label labCondition1;
        private System.Windows.Forms.Label labCondition2;
        private System.Windows.Forms.Label labCondition7a;
        private System.Windows.Forms.Label labCondition7b;
        private System.Windows.Forms.Label labCondition6;
        private System.Windows.Forms.Label labCondition8b;
        private System.Windows.Forms.Label labCondition8a;
        /// <summary>
        /// Designer geometry of labCondition8b and the top of labCondition8a, captured once so the
        /// ORDER_HERMITCRAB layout can restore what the other layout overwrites.
        /// </summary>
        private int _lab8bH, _lab8bL, _lab8bT, _lab8bW;
        private int _lab8aT;
        #endregion

        /// <summary>
        /// Overrides the base step's moveCursor so that this form always reports true.
        /// </summary>
        public override bool moveCursor
        {
            get
            {
                return true;
            }
        }
        /// <summary>
        /// Only the constructor writes these wrappers, and only the ORDER_HERMITCRAB branch of
        /// InitializeForm reads them.
        /// </summary>
        private int lab8bH
        {
            get { return _lab8bH; }
            set { this._lab8bH = value; }
        }
        private int lab8bL
        {
            get { return _lab8bL; }
            set { this._lab8bL = value; }
        }
        private int lab8bT
        {
            get { return _lab8bT; }
            set { this._lab8bT = value; }
        }
        private int lab8bW
        {
            get { return _lab8bW; }
            set { this._lab8bW = value; }
        }
        private int lab8aT
        {
            get { return _lab8aT; }
            set { this._lab8aT = value; }
        }

        #region [生成・破棄]
        public frmConditions()
        {
            // This has to run before the captures below. Until it runs, labCondition8a and
            // labCondition8b are null, and reading their geometry would throw.
            this.InitializeComponent();
            // The capture happens before any InitializeForm call can move the labels, so it
            // records the designer values: 392 by 28 at (90, 244) for 8b and a top of 244 for 8a.
            this.lab8bH = this.labCondition8b.Height;
            this.lab8bL = this.labCondition8b.Left;
            this.lab8bT = this.labCondition8b.Top;
            this.lab8bW = this.labCondition8b.Width;
            this.lab8aT = this.labCondition8a.Top;
            // Replaces the designer placeholder ">>" with the resource text.
            this.btnNext.Text = Sydemex.Properties.Resources.STEP_EXECUTE;
        }
        #endregion

        #region [初期化]
        /// <summary>
        /// ORDER_HERMITCRAB restores the designer layout for paths. Any other value moves label 8b
        /// up to 16 pixels below 7b and widens it to 408 by 36 for notes. Both branches set every
        /// property the other branch changes, so switching back and forth always leaves a
        /// consistent layout.
        /// </summary>
        public void InitializeForm(int orderContent)
        {
            // Restores all five saved values, so a form that first ran the other branch gets its
            // designer layout back.
            if (orderContent == ORDER_HERMITCRAB)
            {
                // 出力条件
                this.labCondition8b.Height = this.lab8bH;
                this.labCondition8b.Left = this.lab8bL;
                this.labCondition8b.Top = this.lab8bT;
                this.labCondition8b.Width = this.lab8bW;
                this.labCondition8a.Top = this.lab8aT;

                // In this layout 8a captions the output path and 7a the source path. Label 7b is
                // shown to hold the source path, and the hardware row in label 6 is hidden.
                this.labCondition8a.Text = Sydemex.Properties.Resources.CONDITIONS_OUTPUTPATH;
                this.labCondition7b.Visible = true;
                this.labCondition7a.Text = Sydemex.Properties.Resources.CONDITIONS_SOURCEPATH;
                this.labCondition6.Visible = false;
                this.labMessage.Text = Sydemex.Properties.Resources.CONDITIONS_MESSAGE2;
            }
            else
            {
                // 運用条件
                this.labCondition8b.Height = 36;
                this.labCondition8b.Left = 68;
                // Traced with the designer top of 7b, which is 216: 8b moves to top 232 and spans
                // 232 to 268 at height 36, and x runs from 68 to 476. This reuses the space of 7b,
                // which this branch hides.
                this.labCondition8b.Top = this.labCondition7b.Top + 16;
                this.labCondition8b.Width = 408;
                // Keeps the caption on the same row as the text it labels.
                this.labCondition8a.Top = this.labCondition8b.Top;

                this.labCondition8a.Text = Sydemex.Properties.Resources.CONDITIONS_NOTES;
                this.labCondition7b.Visible = false;
                this.labCondition6.Visible = true;

                this.labMessage.Text = Sydemex.Properties.Resources.CONDITIONS_MESSAGE1;
            }
            // Both branches pass the same value they were given to the base class's SetImage.
            this.SetImage(orderContent);
        }

        private void frmConditions_VisibleChanged(object sender, EventArgs e)
        {
            // Hiding the form also raises VisibleChanged, and nothing is refreshed then.
            if (this.Visible)
            {
                // The switch uses the inherited order value, not the argument last given to
                // InitializeForm. If the two differ, one layout's texts land in labels arranged
                // for the other layout.
                switch (this.order)
                {
                    case ORDER_HERMITCRAB:
                        this.labCondition1.Text = Sydemex.Properties.Resources.CONDITIONS_MANUFACTURE + 
                                                  Program.behavior.manufacture;
                        this.labCondition2.Text = Sydemex.Properties.Resources.CONDITIONS_PRODUCT_NAME + 
                                                  Program.behavior.productName;
                        // A zero code selects a separate format resource. Both formats receive the
                        // code as argument {0}.
                        if (Program.behavior.magicCode == 0)
                        {
                            this.labCondition3.Text = string.Format(
                                                      Sydemex.Properties.Resources.CONDITIONS_MAGICCODE_ZERO,
                                                      Program.behavior.magicCode);
                        }
                        else {
                            this.labCondition3.Text = string.Format(Sydemex.Properties.Resources.CONDITIONS_MAGICCODE, 
                                                                                                 Program.behavior.magicCode);
                        }
                        this.labCondition4.Text = Sydemex.Properties.Resources.CONDITIONS_PRODUCTKEY + 
                                                  Program.behavior.productKey;
                        // Unlike its neighbours, this label gets the bare sourceVersion with no
                        // caption prefix.
                        this.labCondition5.Text = Program.behavior.sourceVersion;
                        // Both path labels use AutoEllipsis, so a path wider than 392 pixels is
                        // cut short with an ellipsis.
                        this.labCondition7b.Text = Program.behavior.source;
                        this.labCondition8b.Text = Program.behavior.outputDirectory;
                        break;
                    default:
                        // The format receives figures as {0} and numberOfKeys as {1}.
                        string numberOfFigures = string.Format(Sydemex.Properties.Resources.CONDITIONS_NUMBER_OF_FIGURES, 
                                                        Program.behavior.figures, Program.behavior.numberOfKeys);
                        string hard;
                        // 2 selects HDD_AND_CPU and 1 selects CPU. Any other value, including
                        // negative ones, falls through to HDD.
                        if (Program.behavior.hardware == 2)
                        {
                            hard = Sydemex.Properties.Resources.CONDITIONS_HARDWARE + Sydemex.Properties.Resources.HARDWARE_HDD_AND_CPU;
                        }
                        else if (Program.behavior.hardware == 1)
                        {
                            hard = Sydemex.Properties.Resources.CONDITIONS_HARDWARE + Sydemex.Properties.Resources.HARDWARE_CPU;
                        }
                        else
                        {
                            hard = Sydemex.Properties.Resources.CONDITIONS_HARDWARE + Sydemex.Properties.Resources.HARDWARE_HDD;
                        }
                        string program;
                        // This uses the same pattern: 2 gives the VB text, 1 the C# text, and any
                        // other value the C text.
                        if (Program.behavior.programingTool == 2)
                        {
                            program = Sydemex.Properties.Resources.TOOL_RAD_VB;
                        }
                        else if (Program.behavior.programingTool == 1)
                        {
                            program = Sydemex.Properties.Resources.TOOL_RAD_CS;
                        }
                        else
                        {
                            program = Sydemex.Properties.Resources.TOOL_RAD_C;
                        }

                        this.labCondition1.Text = Sydemex.Properties.Resources.CONDITIONS_MANUFACTURE + 
                                                  Program.behavior.manufacture;
                        this.labCondition2.Text = Sydemex.Properties.Resources.CONDITIONS_PRODUCT_NAME + 
                                                  Program.behavior.productName;
                        // In this layout rows 3 and 4 show fixed resource text only, with no
                        // values from behavior.
                        this.labCondition3.Text = Sydemex.Properties.Resources.CONDITIONS_APPLICATION_ID;
                        this.labCondition4.Text = Sydemex.Properties.Resources.CONDITIONS_VSI;
                        this.labCondition5.Text = numberOfFigures;
                        this.labCondition6.Text = hard;
                        this.labCondition7a.Text = Sydemex.Properties.Resources.CONDITIONS_PROGRAMING_TOOL + 
                                                   program;
                        // Here 8b is the 408 by 36 box set by InitializeForm, so several lines of
                        // notes can show before the ellipsis applies.
                        this.labCondition8b.Text = Program.behavior.notes;
                        break;
                }
            }
        }
        #endregion

        #region [コントロールイベント・ハンドラ]
        /// <summary>
        /// Passes 1 to the base class's ShowForm, the same call frmExecuting1 makes when its close
        /// timer fires.
        /// </summary>
        private void btnNext_Click(object sender, System.EventArgs e)
        {
            this.ShowForm(1);
        }
        #endregion

        #region [Windows フォーム デザイナで生成] 
        /// <summary>
        /// This form's InitializeComponent never creates components. The field stays null, so the
        /// null check skips straight to base.Dispose.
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
        /// Each SetChildIndex(…, 0) brings its control to the front, so later calls end up above
        /// earlier ones. labCondition8a finishes above labCondition8b, which matters where the
        /// operating layout lets the two overlap.
        /// </summary>
        private void InitializeComponent()
        {
            this.btnNext = new System.Windows.Forms.Button();
            this.labCondition3 = new System.Windows.Forms.Label();
            this.labCondition4 = new System.Windows.Forms.Label();
            this.labCondition5 = new System.Windows.Forms.Label();
            this.labCondition1 = new System.Windows.Forms.Label();
            this.labCondition2 = new System.Windows.Forms.Label();
            this.labCondition7a = new System.Windows.Forms.Label();
            this.labCondition7b = new System.Windows.Forms.Label();
            this.labCondition6 = new System.Windows.Forms.Label();
            this.labCondition8b = new System.Windows.Forms.Label();
            this.labCondition8a = new System.Windows.Forms.Label();
            ((System.ComponentModel.ISupportInitialize)(this.picStep)).BeginInit();
            this.SuspendLayout();
            // 
            // labMessage 
            // 
            this.labMessage.Text = "";
            // 
            // btnNext 
            // 
            this.btnNext.Location = new System.Drawing.Point(395, 285);
            this.btnNext.Name = "btnNext";
            this.btnNext.Size = new System.Drawing.Size(80, 25);
            this.btnNext.TabIndex = 101;
            this.btnNext.Text = ">>";
            this.btnNext.UseVisualStyleBackColor = true;
            this.btnNext.Click += new System.EventHandler(this.btnNext_Click);
            // 
            // labCondition3 
            // 
            this.labCondition3.AutoSize = true;
            this.labCondition3.Location = new System.Drawing.Point(20, 152);
            this.labCondition3.Name = "labCondition3";
            this.labCondition3.Size = new System.Drawing.Size(75, 12);
            this.labCondition3.TabIndex = 36;
            this.labCondition3.Text = "・Condition3 ：";
            // 
            // labCondition4 
            // 
            this.labCondition4.AutoSize = true;
            this.labCondition4.Location = new System.Drawing.Point(20, 168);
            this.labCondition4.Name = "labCondition4";
            this.labCondition4.Size = new System.Drawing.Size(79, 12);
            this.labCondition4.TabIndex = 37;
            this.labCondition4.Text = "・Condition4 ： ";
            // 
            // labCondition5 
            // 
            this.labCondition5.AutoSize = true;
            this.labCondition5.Location = new System.Drawing.Point(20, 184);
            this.labCondition5.Name = "labCondition5";
            this.labCondition5.Size = new System.Drawing.Size(79, 12);
            this.labCondition5.TabIndex = 38;
            this.labCondition5.Text = "・Condition5 ： ";
            // 
            // labCondition1 
            // 
            this.labCondition1.AutoEllipsis = true;
            this.labCondition1.Location = new System.Drawing.Point(20, 120);
            this.labCondition1.Name = "labCondition1";
            this.labCondition1.Size = new System.Drawing.Size(455, 12);
            this.labCondition1.TabIndex = 39;
            this.labCondition1.Text = "・Condition1 ： ";
            // 
            // labCondition2 
            // 
            this.labCondition2.AutoEllipsis = true;
            this.labCondition2.Location = new System.Drawing.Point(20, 136);
            this.labCondition2.Name = "labCondition2";
            this.labCondition2.Size = new System.Drawing.Size(455, 12);
            this.labCondition2.TabIndex = 40;
            this.labCondition2.Text = "・Condition2 ： ";
            // 
            // labCondition7a 
            // 
            this.labCondition7a.AutoSize = true;
            this.labCondition7a.Location = new System.Drawing.Point(20, 216);
            this.labCondition7a.Name = "labCondition7a";
            this.labCondition7a.Size = new System.Drawing.Size(79, 12);
            this.labCondition7a.TabIndex = 41;
            this.labCondition7a.Text = "・Condition7 ： ";
            // 
            // labCondition7b 
            // 
            this.labCondition7b.AutoEllipsis = true;
            this.labCondition7b.Location = new System.Drawing.Point(90, 216);
            this.labCondition7b.Name = "labCondition7b";
            this.labCondition7b.Size = new System.Drawing.Size(392, 28);
            this.labCondition7b.TabIndex = 43;
            this.labCondition7b.Text = "<TODO>__ ";
            // 
            // labCondition6 
            // 
            this.labCondition6.AutoSize = true;
            this.labCondition6.Location = new System.Drawing.Point(20, 200);
            this.labCondition6.Name = "labCondition6";
            this.labCondition6.Size = new System.Drawing.Size(79, 12);
            this.labCondition6.TabIndex = 106;
            this.labCondition6.Text = "・Condition6 ： ";
            // 
            // labCondition8b 
            // 
            this.labCondition8b.AutoEllipsis = true;
            this.labCondition8b.Location = new System.Drawing.Point(90, 244);
            this.labCondition8b.Name = "labCondition8b";
            this.labCondition8b.Size = new System.Drawing.Size(392, 28);
            this.labCondition8b.TabIndex = 202;
            this.labCondition8b.Text = "<TODO>__ ";
            // 
            // labCondition8a 
            // 
            this.labCondition8a.AutoSize = true;
            this.labCondition8a.Location = new System.Drawing.Point(20, 244);
            this.labCondition8a.Name = "labCondition8a";
            this.labCondition8a.Size = new System.Drawing.Size(79, 12);
            this.labCondition8a.TabIndex = 203;
            this.labCondition8a.Text = "・Condition8 ： ";
            // 
            // frmConditions 
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(494, 322);
            this.Controls.Add(this.labCondition7a);
            this.Controls.Add(this.labCondition8a);
            this.Controls.Add(this.labCondition8b);
            this.Controls.Add(this.labCondition6);
            this.Controls.Add(this.labCondition7b);
            this.Controls.Add(this.labCondition2);
            this.Controls.Add(this.labCondition1);
            this.Controls.Add(this.labCondition5);
            this.Controls.Add(this.labCondition4);
            this.Controls.Add(this.labCondition3);
            this.Controls.Add(this.btnNext);
            this.Name = "frmConditions";
            this.Text = "Conditions";
            this.VisibleChanged += new System.EventHandler(this.frmConditions_VisibleChanged);
            this.Controls.SetChildIndex(this.picStep, 0);
            this.Controls.SetChildIndex(this.btnReverse, 0);
            this.Controls.SetChildIndex(this.btnNext, 0);
            this.Controls.SetChildIndex(this.labCondition3, 0);
            this.Controls.SetChildIndex(this.labCondition4, 0);
            this.Controls.SetChildIndex(this.labCondition5, 0);
            this.Controls.SetChildIndex(this.labCondition1, 0);
            this.Controls.SetChildIndex(this.labCondition2, 0);
            this.Controls.SetChildIndex(this.labCondition7b, 0);
            this.Controls.SetChildIndex(this.labMessage, 0);
            this.Controls.SetChildIndex(this.labCondition6, 0);
            this.Controls.SetChildIndex(this.labCondition8b, 0);
            this.Controls.SetChildIndex(this.labCondition8a, 0);
            this.Controls.SetChildIndex(this.labCondition7a, 0);
            ((System.ComponentModel.ISupportInitialize)(this.picStep)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion
    }
}
