using System;
using System.Drawing;
using System.Windows.Forms;

namespace Sydemex
{
    /// <summary>
    /// Base form of every wizard step. frmMain holds the steps as child controls, so a step is a
    /// form without border that is not top-level and fills frmMain.
    /// </summary>
    public class frmStep : Form
    {
        public const int ORDER_UNKNOWN = 0,
                         ORDER_SYDEMEX = 1,
                         ORDER_HERMITCRAB = 2;

        /// <summary>
        /// Step pictures for the start page (-1), order not chosen (0), Sydemex (1) and Hermit Crab
        /// (2). The art is missing: each is a blank placeholder.
        /// </summary>
        private static readonly Image[] images = { new Bitmap(494, 60), new Bitmap(494, 60), new Bitmap(494, 60), new Bitmap(494, 60) };

        protected Label labMessage;
        protected Button btnReverse;
        protected PictureBox picStep;
        private Label labInformation;

        /// <summary>
        /// The order that this step belongs to; SetImage records it.
        /// </summary>
        public int order;

        /// <summary>
        /// How many steps the back button goes.
        /// </summary>
        public int reverse = -1;

        public virtual bool moveCursor
        {
            get { return false; }
        }

        public frmStep()
        {
            this.picStep = new PictureBox();
            this.labMessage = new Label();
            this.labInformation = new Label();
            this.btnReverse = new Button();
            this.picStep.Location = new Point(0, 0);
            this.picStep.Size = new Size(494, 60);
            this.picStep.Name = "picStep";
            this.labMessage.Location = new Point(20, 75);
            this.labMessage.Size = new Size(455, 36);
            this.labMessage.Name = "labMessage";
            this.labInformation.Location = new Point(20, 150);
            this.labInformation.Size = new Size(455, 24);
            this.labInformation.ForeColor = Color.Red;
            this.labInformation.Name = "labInformation";
            this.btnReverse.Location = new Point(310, 285);
            this.btnReverse.Size = new Size(80, 25);
            this.btnReverse.Text = "<< Back";
            this.btnReverse.Name = "btnReverse";
            this.btnReverse.Click += new EventHandler(this.btnReverse_Click);
            this.Controls.Add(this.picStep);
            this.Controls.Add(this.labMessage);
            this.Controls.Add(this.labInformation);
            this.Controls.Add(this.btnReverse);
            this.TopLevel = false;
            this.FormBorderStyle = FormBorderStyle.None;
            this.Dock = DockStyle.Fill;
        }

        /// <summary>
        /// Records the order and shows its picture.
        /// </summary>
        public void SetImage(int orderContent)
        {
            this.order = orderContent;
            this.picStep.Image = images[orderContent + 1];
        }

        /// <summary>
        /// Leaves this step and has frmMain show the step Number steps away.
        /// </summary>
        public void ShowForm(int Number)
        {
            this.Hide();
            ((frmMain)this.Parent).ShowForm(this.order, Number);
        }

        /// <summary>
        /// Shows a check's message on the step; an empty text clears it.
        /// </summary>
        public void ShowInformation(string text)
        {
            this.labInformation.Text = text;
        }

        private void btnReverse_Click(object sender, EventArgs e)
        {
            ShowForm(this.reverse);
        }
    }
}
