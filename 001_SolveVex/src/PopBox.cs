/*
 * A small yellow panel that shows up to three centred lines of text inside a one-pixel bevelled
 * border. The constructor fixes the panel's own position and size and builds the labels. Callers
 * change the text through the public label fields, and OnPaint redraws the border on each repaint.
 */
namespace SolveVex
{
    using System.Windows.Forms;
    using System.Drawing;

    public class PopBox : Control
    {

		public System.Windows.Forms.Label MainLabel1;
        public System.Windows.Forms.Label MainLabel2;
        public System.Windows.Forms.Label MainLabel3;

        public PopBox()
        {
            

            Location = new Point(32, 24);
            // The width of 176 is the labels' left of 12, plus their width of 152, plus a matching
            // 12-pixel margin, so the centred text sits in the middle.
            Size = new Size(176, 92);
            BackColor = Color.FromArgb(255, 255, 128);

            MainLabel1 = new Label();


            // Rows start at 16, 43 and 70, which is 27 pixels apart. With a height of 16 the last
            // row ends at 86, inside the panel's 92.
            MainLabel1.Top = 16;
            MainLabel1.Left = 12;
            MainLabel1.Height = 16;
            MainLabel1.Width = 152;
            MainLabel1.TextAlign = ContentAlignment.TopCenter;
            MainLabel1.Text = "Loading";
            this.Controls.Add(MainLabel1);

            MainLabel2 = new Label();


            MainLabel2.Top = 43;
            MainLabel2.Left = 12;
            MainLabel2.Height = 16;
            MainLabel2.Width = 152;
            MainLabel2.TextAlign = ContentAlignment.TopCenter;
            MainLabel2.Text = "";
            this.Controls.Add(MainLabel2);

            MainLabel3 = new Label();


            MainLabel3.Top = 70;
            MainLabel3.Left = 12;
            MainLabel3.Height = 16;
            MainLabel3.Width = 152;
            MainLabel3.TextAlign = ContentAlignment.TopCenter;
            MainLabel3.Text = "";
            this.Controls.Add(MainLabel3);

        }
        protected override void OnPaint(PaintEventArgs e)
        {
            Graphics g = e.Graphics;
            Pen p = new Pen(Color.Black);
            p.Color = Color.AliceBlue;
            // A light colour on the left and top and a dark one on the right and bottom gives a
            // raised edge. The lines run along coordinate 1 and along Width-2 and Height-2, so
            // they stay inside the control.
            g.DrawLine(p, 1, this.Height - 2, 1, 1);
            g.DrawLine(p, 1, 1, this.Width - 2, 1);
            p.Color = Color.SteelBlue;
            g.DrawLine(p, this.Width - 2, 1, this.Width - 2, this.Height - 2);
            g.DrawLine(p, this.Width - 2, this.Height - 2, 1, this.Height - 2);
            p.Dispose();
        }

    }
}
