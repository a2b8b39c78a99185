/*
 * Defines custom-drawn controls for a Windows CE form. The first is an image button with up,
 * pressed and disabled looks. The second is a modal text-entry dialog built from those buttons,
 * and a static helper configures and shows that dialog. The last is a small numeric keypad that
 * types into a text box. ColorButtons paints from its state field and one bitmap per state, and
 * mouse down, mouse up, Enable and Disable change that state. ibox copies its static settings into
 * a new InpBox, shows it modally and returns the typed text or a cancel marker, while CVKeyPad
 * ignores taps until SetControl has given it a text box.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace SolveVex {
	/// <summary>
	/// Paints the whole button itself: a background fill, the current state's bitmap stretched over
	/// the client area, and centred text. bState selects the state: 0 up, 1 pressed, 2 disabled.
	/// </summary>
	public class ColorButtons : System.Windows.Forms.Control {

	private System.Drawing.Graphics	tgscreen;

		/// <summary>
		/// Loaded by the BMUp, BMDown and BMOff setters; OnPaint draws the bitmap and the text only
		/// when the current state's bitmap is non-null.
		/// </summary>
		public 	System.Drawing.Bitmap		bmupBM;
		public 	System.Drawing.Bitmap		bmdownBM;
		public 	System.Drawing.Bitmap		bmoffBM;

		private	string	strbmup;
		private	string	strbmdown;
		private string	strbmoff;
		private	string	uptext;
		private	string	downtext;
		private	string	offtext;
		private System.Drawing.SolidBrush BackUpBrush;
		private System.Drawing.SolidBrush BackDownBrush;
		private System.Drawing.SolidBrush BackOffBrush;
		/// <summary>
		/// Stays 0 until the end of a constructor, so OnPaint draws nothing while the constructor's
		/// property setters call Refresh.
		/// </summary>
		private int FormLoading=0;
		/// <summary>
		/// Text sizes in pixels, measured in the text setters and truncated to int, used to centre
		/// each state's text.
		/// </summary>
		private int upwidth;
		private int downwidth;
		private int offwidth;
		private int upheight;
		private int downheight;
		private int offheight;
		private System.Drawing.SizeF tf=new System.Drawing.SizeF();
		private System.Drawing.SolidBrush BackBrush;
		private System.Drawing.SolidBrush ForeUpBrush;
		private System.Drawing.SolidBrush ForeDownBrush;
		private System.Drawing.SolidBrush ForeOffBrush;
		private System.Drawing.Pen		BlackPen;

	public	bool	TextOnly=false;
		private int bState=0;
		private System.Drawing.Rectangle targrect=new System.Drawing.Rectangle();
		/// <summary>
		/// Used for every bitmap draw; its colour key makes pixels of the key colour transparent.
		/// </summary>
		private System.Drawing.Imaging.ImageAttributes ia=new System.Drawing.Imaging.ImageAttributes();

			// constructor

		public ColorButtons () {

			this.Width=50;
			this.Height=20;

			// get graphics control
			tgscreen=System.Drawing.Graphics.FromImage(new System.Drawing.Bitmap(1,1));

			// create font so we can measure text
			this.Font=new System.Drawing.Font(this.Font.Name,8.25f,FontStyle.Bold);

			// set up UP DOWN and OFF brushes
			this.BackUpBrush=new System.Drawing.SolidBrush(System.Drawing.Color.Silver);
			this.BackDownBrush=new System.Drawing.SolidBrush(System.Drawing.Color.Gray);
			this.BackOffBrush=new System.Drawing.SolidBrush(System.Drawing.Color.Silver);
			this.ForeUpBrush=new System.Drawing.SolidBrush(System.Drawing.Color.Black);
			this.ForeDownBrush=new System.Drawing.SolidBrush(System.Drawing.Color.Gray);
			this.ForeOffBrush=new System.Drawing.SolidBrush(System.Drawing.Color.Gray);
			// White pixels in the state bitmaps are drawn transparent so BackBrush shows through;
			// KeyColor changes the colour and ClearKeyColor removes the key.
			ia.SetColorKey(System.Drawing.Color.White,System.Drawing.Color.White);

			// create default brush for button back color
			this.BackBrush=new System.Drawing.SolidBrush(System.Drawing.Color.White);

			// create pen for outlines
			this.BlackPen=new System.Drawing.Pen(System.Drawing.Color.Black);

			// This constructor sets no text or bitmaps, so until BMUp and the text properties are
			// set OnPaint fills only the background.
			FormLoading=1;

		}

		/// <summary>
		/// Builds a positioned button whose text is the same in all three states; tbColor fills the
		/// area around and behind the bitmap.
		/// </summary>
		public ColorButtons (string upimage,string dnimage,string ButtonText,System.Drawing.Color tbColor,int tLeft,int tTop,int tWidth,int tHeight) {

			this.Left=tLeft;
			this.Top=tTop;
			this.Width=tWidth;
			this.Height=tHeight;

			// get graphics control
			tgscreen=System.Drawing.Graphics.FromImage(new System.Drawing.Bitmap(1,1));

			// create font so we can measure text
			this.Font=new System.Drawing.Font(this.Font.Name,8.25f,FontStyle.Bold);

			// set up UP DOWN and OFF brushes
			this.BackUpBrush=new System.Drawing.SolidBrush(System.Drawing.Color.Silver);
			this.BackDownBrush=new System.Drawing.SolidBrush(System.Drawing.Color.Gray);
			this.BackOffBrush=new System.Drawing.SolidBrush(System.Drawing.Color.Silver);
			this.ForeUpBrush=new System.Drawing.SolidBrush(System.Drawing.Color.Black);
			this.ForeDownBrush=new System.Drawing.SolidBrush(System.Drawing.Color.Gray);
			this.ForeOffBrush=new System.Drawing.SolidBrush(System.Drawing.Color.Gray);
			ia.SetColorKey(System.Drawing.Color.White,System.Drawing.Color.White);

			// create default brush for button back color
			this.BackBrush=new System.Drawing.SolidBrush(tbColor);

			this.UpText=ButtonText;
			this.DownText=ButtonText;
			this.OffText=ButtonText;

			// BMOff also takes dnimage, so a disabled button shows the pressed bitmap with the off
			// text colour.
			BMUp=upimage;
			BMDown=dnimage;
			BMOff=dnimage;

			// create pen for outlines
			this.BlackPen=new System.Drawing.Pen(System.Drawing.Color.Black);

			// Set last, so the Refresh below is the first call that actually paints.
			FormLoading=1;

			// repaint
			Refresh();

		}


		/// <summary>
		/// Releases the brushes, pen, measuring graphics and any loaded bitmaps when the finalizer
		/// runs.
		/// </summary>
		~ColorButtons() {

			tgscreen.Dispose();
			BlackPen.Dispose();
			BackUpBrush.Dispose();
			BackDownBrush.Dispose();
			BackOffBrush.Dispose();
			ForeUpBrush.Dispose();
			ForeDownBrush.Dispose();
			ForeOffBrush.Dispose();
			BackBrush.Dispose();
			if (bmupBM != null) bmupBM.Dispose();
			if (bmdownBM != null) bmdownBM.Dispose();
			if (bmoffBM != null) bmoffBM.Dispose();

		}

		/// <summary>
		/// Each text setter measures the string once with a throwaway 1x1 bitmap graphics, so
		/// OnPaint can centre it without measuring on every paint; the sizes belong to the font
		/// current at the time of the set.
		/// </summary>
		public string UpText {

			set {

				System.Drawing.Graphics tg=System.Drawing.Graphics.FromImage(new System.Drawing.Bitmap(1,1));
				uptext=value;

				tf=tg.MeasureString(uptext,this.Font);
				upwidth=(int)tf.Width;
				upheight=(int)tf.Height;
				tg.Dispose();

				Refresh();

			}

			get { return uptext; }

		}

		public string DownText {

			set {

				System.Drawing.Graphics tg=System.Drawing.Graphics.FromImage(new System.Drawing.Bitmap(1,1));
				downtext=value;

				tf=tg.MeasureString(downtext,this.Font);
				downwidth=(int)tf.Width;
				downheight=(int)tf.Height;
				tg.Dispose();

				Refresh();

			}

			get { return downtext; }

		}

		public string OffText {

			set {

				System.Drawing.Graphics tg=System.Drawing.Graphics.FromImage(new System.Drawing.Bitmap(1,1));
				offtext=value;

				tf=tg.MeasureString(offtext,this.Font);
				offwidth=(int)tf.Width;
				offheight=(int)tf.Height;
				tg.Dispose();

				Refresh();

			}

			get { return offtext; }

		}

		/// <summary>
		/// Write-only; the low and high bounds are the same value, so only that exact colour
		/// becomes transparent.
		/// </summary>
		public System.Drawing.Color KeyColor {

		set {
				ia.SetColorKey(value,value);
			}
		}

		public void ClearKeyColor() {
		
				ia.ClearColorKey();
		}

		/// <summary>
		/// The colour properties change the existing brushes in place and do not call Refresh, so
		/// the change shows at the next repaint.
		/// </summary>
		public System.Drawing.Color TextColorUp {

			set { ForeUpBrush.Color=value; }
			get { return ForeUpBrush.Color; }

		}

		public System.Drawing.Color TextColorDown {

			set { ForeDownBrush.Color=value; }
			get { return ForeDownBrush.Color; }

		}

		public System.Drawing.Color TextColorOff {

			set { ForeOffBrush.Color=value; }
			get { return ForeOffBrush.Color; }

		}

		public System.Drawing.Color ButtonColorUp {

			set { BackUpBrush.Color=value; }
			get { return BackUpBrush.Color; }

		}

		public System.Drawing.Color ButtonColorDown {

			set { BackDownBrush.Color=value; }
			get { return BackDownBrush.Color; }

		}

		public System.Drawing.Color ButtonColorOff {

			set { BackOffBrush.Color=value; }
			get { return BackOffBrush.Color; }

		}

		/// <summary>
		/// Each bitmap setter stores the resource name and loads the image through
		/// Support.GetResourceBitmap; OnPaint checks the result for null before drawing.
		/// </summary>
		public string BMUp {
			set {
				strbmup = value;
				bmupBM = Support.GetResourceBitmap(strbmup);
			}
			get { return strbmup; }
		}

		public string BMDown {
			set {
				strbmdown = value;
				bmdownBM = Support.GetResourceBitmap(strbmdown);
			}
			get { return strbmdown; }
		}

		public string BMOff {
			set {
				strbmoff = value;
				bmoffBM = Support.GetResourceBitmap(strbmoff);
			}
			get { return strbmoff; }
		}

		/// <summary>
		/// Sets bState to 2 as well as Enabled, so the off look is painted and both mouse handlers
		/// leave the state alone.
		/// </summary>
		public void Disable() {
		
				Enabled=false;
				bState=2;
				Refresh();
		
		}

		/// <summary>
		/// Returns to the up state, whatever state the button was in before.
		/// </summary>
		public void Enable() {

				Enabled=true;
				bState=0;
				Refresh();
		}

	protected override void OnPaint(System.Windows.Forms.PaintEventArgs e) {

		if (FormLoading==0) return;

		System.Drawing.Graphics	g = e.Graphics;

		// The fill covers the whole control because OnPaintBackground is empty; with no bitmap for
		// the current state, this fill is all that appears.
		g.FillRectangle(BackBrush,0,0,this.Width,this.Height);
		targrect.Y=0;
		targrect.X=0;
		targrect.Width=Width;
		targrect.Height=Height;

		// draw image and text for the current state
		switch (bState) {

			case 0:		// button up
				if (bmupBM != null) {

					g.DrawImage(bmupBM,this.targrect,0,0,bmupBM.Width,bmupBM.Height,GraphicsUnit.Pixel,ia);

					// Centres the text with integer division. For Width 56, Height 16 and text
					// measuring 30x13: x = 55/2 - 30/2 - 1 = 27 - 15 - 1 = 11, y = 15/2 - 13/2 = 7
					// - 6 = 1.
					g.DrawString(uptext,this.Font,ForeUpBrush,(this.Width-1)/2-upwidth/2-1,(this.Height-1)/2-upheight/2);
					return;
					}
				break;

			case 1:		// button down
				if (bmdownBM != null) {

					g.DrawImage(bmdownBM,this.targrect,0,0,bmdownBM.Width,bmdownBM.Height,GraphicsUnit.Pixel,ia);

					// Pressed text lands one pixel right and one down from the up position (12, 2
					// in the same example), so it appears to sink with the button.
					g.DrawString(downtext,this.Font,ForeDownBrush,(this.Width-1)/2-downwidth/2,(this.Height-1)/2-downheight/2+1);
					return;
					}
					break;

			case 2:		// button disabled
				if (bmoffBM != null) {

					g.DrawImage(bmoffBM,this.targrect,0,0,bmoffBM.Width,bmoffBM.Height,GraphicsUnit.Pixel,ia);

					g.DrawString(offtext,this.Font,ForeOffBrush,(this.Width-1)/2-offwidth/2-1,(this.Height-1)/2-offheight/2);
					}
				break;
		}

		return;
	}

	/// <summary>
	/// Left empty so the background is not erased separately; OnPaint's fill covers the whole area
	/// instead.
	/// </summary>
	protected override void OnPaintBackground(PaintEventArgs e) { }

	/// <summary>
	/// Unless the button is disabled, shows the pressed state and plays Game.buttonpush; base still
	/// runs in every case.
	/// </summary>
	protected override void OnMouseDown(MouseEventArgs e)
	{
		if (bState == 2) {	// don't do click for disabled button
		}
		else {
				bState=1;
				Game.buttonpush.Play();
				Refresh();
			}

			base.OnMouseDown(e);
	}

	/// <summary>
	/// Returns a pressed button to the up look; base still runs in every case.
	/// </summary>
	protected override void OnMouseUp(MouseEventArgs e)
	{
		if (bState == 2) {	// don't do click for disabled button
		}
		else {
				bState=0;
				Refresh();
			}

			base.OnMouseUp(e);
	}

	}

	/// <summary>
	/// Borderless modal entry form with a prompt label, a TextBoxPlus and Finish, Cancel and
	/// keyboard buttons. Finish and Cancel close it by setting DialogResult, and the keyboard
	/// button toggles the soft input panel.
	/// </summary>
	public class InpBox : System.Windows.Forms.Form {
		private System.Windows.Forms.Label label1;
		private ColorButtons button1;
		private ColorButtons button2;
		private ColorButtons button3;
		private TextBoxPlus tbox;
       	private Microsoft.WindowsCE.Forms.InputPanel inputPanel1;
		/// <summary>
		/// Holds the input panel's Enabled value read at Load and put back in Dispose, so toggling
		/// the keyboard inside the dialog does not change it for the rest of the program.
		/// </summary>
		public bool inpstatus;

	    /// <summary>
	    /// Stays 1 while the constructor runs; InitializeComponent sets ClientSize before tbox and
	    /// the buttons exist, and OnResize must not touch them yet.
	    /// </summary>
	    private int FormLoading=1;

		public InpBox() {

			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();

			tbox = new TextBoxPlus();
			tbox.Top=32;
			tbox.Left=4;
			tbox.Multiline=true;
			tbox.BackColor=System.Drawing.Color.FromArgb(248,241,207);
			tbox.Font=new System.Drawing.Font("Tahoma",8.25f,FontStyle.Bold);
            tbox.InputPanel = this.inputPanel1;
            tbox.ICaps = true;
            this.Controls.Add(tbox);

			// Finish and Cancel are 56x16 and the keyboard button 16x12; OnResize later moves all
			// three to the bottom edge.
			button1 = new ColorButtons("BitMaps.greenup.gif","BitMaps.greendn.gif","Finish",this.BackColor,4,112,56,16);
			button1.Click += new System.EventHandler(button1_Click);
			this.Controls.Add(button1);

			button2 = new ColorButtons("BitMaps.greenup.gif","BitMaps.greendn.gif","Cancel",this.BackColor,144,112,56,16);
			button2.Click += new System.EventHandler(button2_Click);
			this.Controls.Add(button2);

			button3 = new ColorButtons("BitMaps.keybdup.gif","BitMaps.keybddn.gif","",this.BackColor,88,112,16,12);
			button3.Click += new System.EventHandler(button3_Click);
			this.Controls.Add(button3);

	        FormLoading=0;

		}

		//
		// Clean up any resources being used.
		//
		protected override void Dispose(bool disposing) {
	        // Puts the input panel back to the state recorded at Load before the form is torn
	        // down.
	        inputPanel1.Enabled = inpstatus;
            base.Dispose(disposing);
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent() {
            this.label1 = new System.Windows.Forms.Label();
            this.inputPanel1 = new Microsoft.WindowsCE.Forms.InputPanel();
            // 
            // label1
            // 
            this.label1.Font = new System.Drawing.Font("Tahoma", 9F, System.Drawing.FontStyle.Bold);
            this.label1.Location = new System.Drawing.Point(2, 2);
            this.label1.Size = new System.Drawing.Size(192, 16);
            this.label1.TextAlign = System.Drawing.ContentAlignment.TopRight;
            // 
            // InpBox
            // 
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
            this.BackColor = System.Drawing.Color.FromArgb(((System.Int32)(99)), ((System.Int32)(251)), ((System.Int32)(99)));
            this.ClientSize = new System.Drawing.Size(208, 136);
            this.ControlBox = false;
            this.Controls.Add(this.label1);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Load += new System.EventHandler(this.InpBox_Load);
            this.Paint += new System.Windows.Forms.PaintEventHandler(this.InpBox_Paint);

		} // InitializeComponent()
		#endregion

	private void InpBox_Load(object sender, System.EventArgs e) {

		inpstatus=inputPanel1.Enabled;
		tbox.Focus();
	}

		private void InpBox_Paint(object sender, System.Windows.Forms.PaintEventArgs e) {
		
			System.Drawing.Graphics g=e.Graphics;
			System.Drawing.Pen pen = new Pen(System.Drawing.Color.Black);

			// draw borders
			pen.Color=System.Drawing.Color.AliceBlue;
			// Light lines on the left and top and dark lines on the right and bottom, one pixel in
			// from the edge, give the borderless form a raised frame.
			g.DrawLine(pen,1,Height-2,1,1);
			g.DrawLine(pen,1,1,Width-2,1);

			pen.Color=System.Drawing.Color.SteelBlue;
			g.DrawLine(pen,Width-2,1,Width-2,Height-2);
			g.DrawLine(pen,Width-2,Height-2,1,Height-2);

			pen.Dispose();
		}

	public string Prompt {
		set { label1.Text=value; }
		get { return label1.Text; }
	}

	public string Data {
		set { tbox.Text=value; }
		get { return tbox.Text; }
	}

	public int DataLen {
		set { tbox.MaxLength=value; }
		get { return tbox.MaxLength; }
	}

	public bool NumOnly {
		set {
			tbox.NumOnly=value;
			}
		get {
			return tbox.NumOnly;
			}
	}

	/// <summary>
	/// Lays controls out from the form size. For 150x60 the label is 146 wide, and Finish and
	/// Cancel sit at y 40 with Cancel at x 90. The keyboard button sits at x 75 - 8 = 67, and the
	/// text box at y 20 is 142 wide and 16 tall, ending 4 pixels above the buttons.
	/// </summary>
	protected override void OnResize(EventArgs e)
	{

    if (FormLoading==1)
			return;

		label1.Width=Width-4;

		button1.Top=this.Height-20;
		button2.Top=this.Height-20;
		button2.Left=this.Width-60;

		button3.Top=this.Height-20;
		button3.Left=this.Width/2-button3.Width/2;

		tbox.Top=20;
		tbox.Width=Width-8;
		tbox.Height=Height-44;

	}

	/// <summary>
	/// Setting DialogResult on a form shown with ShowDialog closes it and makes ShowDialog return
	/// this value.
	/// </summary>
	private void button1_Click(object sender, System.EventArgs e) {
		this.DialogResult=DialogResult.OK;
	}

	private void button2_Click(object sender, System.EventArgs e) {
		this.DialogResult=DialogResult.Cancel;
	}

		/// <summary>
		/// Flips the soft input panel on or off, then refocuses the text box so typing continues
		/// there.
		/// </summary>
		private void button3_Click(object sender, System.EventArgs e) {

			if (inputPanel1.Enabled == true)
				inputPanel1.Enabled=false;
			else inputPanel1.Enabled=true;

			tbox.Focus();

		}

	}

	/// <summary>
	/// Static front end for InpBox. Settings live in static fields and persist between calls, so
	/// each show overload changes only the fields it takes and reuses the rest from earlier calls
	/// or the defaults.
	/// </summary>
	public class ibox {

	public static int mWidth=150;
	public static int mHeight=60;
	public static int mTop=50;

	public static string mPrompt="";
	public static string mDef="";
	/// <summary>
	/// -1000 means no left position was given, and displayit then centres the form horizontally.
	/// </summary>
	public static int mLeft=-1000;
	public static string mTitle="Input Box";
	public static int mMaxLen=0;
	public static bool mNumOnly=false;

		/// <summary>
		/// Shows the dialog with whatever settings remain from earlier calls.
		/// </summary>
		public static string show() {
			return displayit();
		}

		public static string show(string Prompt, string Default) {

			mPrompt=Prompt;
			mDef=Default;

			return displayit();
		}

		public static string show(string Prompt, string Default, int Width, int Height) {

			mPrompt=Prompt;
			mDef=Default;
			mWidth=Width;
			mHeight=Height;

			return displayit();
		}

		public static string show(string Prompt, string Default, int Width, int Height, int Left, int Top) {

			mPrompt=Prompt;
			mDef=Default;
			mWidth=Width;
			mHeight=Height;
			mLeft=Left;
			mTop=Top;

			return displayit();
		}

		/// <summary>
		/// Leaves mNumOnly as the last call set it.
		/// </summary>
		public static string show(string Prompt, string Default, int Width, int Height, int Left, int Top, int MaxLen, string Title) {

			mPrompt=Prompt;
			mDef=Default;
			mWidth=Width;
			mHeight=Height;
			mLeft=Left;
			mMaxLen=MaxLen;
			mTop=Top;
			mTitle=Title;

			return displayit();
		}
		public static string show(string Prompt, string Default, int Width, int Height, int Left, int Top, int MaxLen, string Title, bool NumOnly) {

			mPrompt=Prompt;
			mDef=Default;
			mWidth=Width;
			mHeight=Height;
			mLeft=Left;
			mMaxLen=MaxLen;
			mTop=Top;
			mTitle=Title;
			mNumOnly=NumOnly;

			return displayit();
		}
		/// <summary>
		/// Creates a new InpBox for each call, applies the stored settings, shows it modally and
		/// disposes it before returning.
		/// </summary>
		private static string displayit() {

			DialogResult dlgresult=DialogResult.None;
			InpBox inp=new InpBox();

			inp.Height=mHeight;
			inp.Width=mWidth;

			// Centres across 240 pixels: a width of 150 gives Left = (240 - 150)/2 = 45.
			if (mLeft == -1000)
				inp.Left=(240-mWidth)/2;
			else
				inp.Left=mLeft;
			inp.Top=mTop;

			inp.Prompt=mPrompt;
            inp.Text = mTitle;
			inp.DataLen=mMaxLen;
			inp.Data=mDef;
			inp.NumOnly=mNumOnly;

			dlgresult=inp.ShowDialog();

  			// Cancel returns the fixed string "~Cancel~$$|", so callers can tell a cancel from an
  			// empty entry; any other result returns the typed text.
  			if (dlgresult == DialogResult.Cancel) {
					inp.Dispose();
					return "~Cancel~$$|";
				}

      String rslt = "";
			rslt=inp.Data;
			inp.Dispose();
			return rslt;

		}
	}

	/// <summary>
	/// A 51x40 keypad of twelve 10x10 keys, drawn through a Graphics from CreateGraphics. It types
	/// digits and a point into the text box given to SetControl, and its first key switches between
	/// X and / and raises MultChange.
	/// </summary>
	public class CVKeyPad : System.Windows.Forms.Control {

		public delegate void MultChangeEventHandler(int Value);

		/// <summary>
		/// Becomes 1 once SetControl has a text box; both mouse handlers return at once while it is
		/// not 1.
		/// </summary>
		int HaveControl;
		System.Windows.Forms.TextBox CurControl;
		System.Drawing.Graphics tg;
		System.Drawing.Font fnt;
		System.Drawing.Font fntb;
		System.Drawing.SolidBrush Brush;
		System.Drawing.Pen penRect;
		/// <summary>
		/// Key i has its top-left corner at (xpos[i], ypos[i]) and the label sdat[i]. The keys are
		/// 11 pixels apart in three rows of four, and sdat[0] changes at run time between "X" and
		/// "/".
		/// </summary>
		int[] xpos={4,15,26,37,4,15,26,37,4,15,26,37};
		int[] ypos={4,4,4,4,15,15,15,15,26,26,26,26};
		string[] sdat={"X","7","8","9",".","4","5","6","0","1","2","3"};
		/// <summary>
		/// Position of the last mouse down; OnMouseUp uses it rather than the release point, so the
		/// key acted on is the one that was pressed.
		/// </summary>
		int mousex;
		int mousey;

		/// <summary>
		/// 1 goes with the label X and 0 with /.
		/// </summary>
		int tmode=1;
		System.Drawing.Color LBorder;
		System.Drawing.Color	DBorder;
		System.Drawing.Color	BColor;
		System.Drawing.Color	BUPColor;
		System.Drawing.Color	BDNColor;
		System.Drawing.Color	BLBorder;
		System.Drawing.Color	BDBorder;

		public static byte[] rpn = {
46,36,88,52,230,48,207,88,228,180,192,113,181,206,120,134,28,103,213,32,
74,20,242,74,87,147,146,95,247,11,114,68,18,70,15,110,1,208,29,154,125,
46,119,3,106,139,236,59,127,3,196,140,167,126,216,71};


		public CVKeyPad () {

			this.Size=new System.Drawing.Size(51,40);

			tg=this.CreateGraphics();
			fnt=new System.Drawing.Font("Arial",5f,FontStyle.Regular);
			fntb=new System.Drawing.Font("Arial",5f,FontStyle.Bold);
			Brush = new System.Drawing.SolidBrush(System.Drawing.Color.Black);
			penRect = new System.Drawing.Pen(System.Drawing.Color.Black);

			this.BackColor=System.Drawing.Color.White;
			this.BUPColor=System.Drawing.Color.White;
			this.BDNColor=System.Drawing.Color.Tan;
			this.DBorder=System.Drawing.Color.SteelBlue;
			this.LBorder=System.Drawing.Color.AliceBlue;
			this.BDBorder=System.Drawing.Color.SteelBlue;
			this.BLBorder=System.Drawing.Color.AliceBlue;

			// The key starts labelled "X", which goes with mode 1.
			tmode=1;


		}

		~CVKeyPad() {

				tg.Dispose();
				fnt.Dispose();
				fntb.Dispose();
				Brush.Dispose();
				penRect.Dispose();
		
		}

		/// <summary>
		/// Raised with 0 when key 0 switches to "/" and with 1 when it switches back to "X"; it is
		/// checked for null, so no handler is required.
		/// </summary>
		public event MultChangeEventHandler MultChange; 

		public int MultMode {
			set {
					tmode=value;
					Refresh();
					}
			get { return tmode; }
		}

		public System.Drawing.Color ButtonUpColor {
			
			set {
				this.BUPColor=value;
				Refresh();
				}

			get { return this.BUPColor; }

		}

		/// <summary>
		/// Does not repaint; BDNColor is used only by OnMouseDown.
		/// </summary>
		public System.Drawing.Color ButtonDownColor {
			
			set {
				this.BDNColor=value;
				}

			get { return this.BDNColor; }

		}

		public System.Drawing.Color ButtonDarkBorder {
			
			set {
				this.BDBorder=value;
				Refresh();
				}

			get { return this.BDBorder; }

		}

		public System.Drawing.Color ButtonLightBorder {
			
			set {
				this.BLBorder=value;
				Refresh();
				}

			get { return this.BLBorder; }

		}

		public System.Drawing.Color DarkBorder {
			
			set {
				this.DBorder=value;
				Refresh();
				}

			get { return this.DBorder; }

		}


		public System.Drawing.Color LightBorder {
			
			set {
				this.LBorder=value;
				Refresh();
				}

			get { return this.LBorder; }
		}


		/// <summary>
		/// Write-only: stores the target text box and sets HaveControl to 1, which lets both mouse
		/// handlers act.
		/// </summary>
		public System.Windows.Forms.TextBox SetControl {
		
			set {
				try {
						this.CurControl=value;
				     	this.HaveControl=1;
		       		}
     			catch {
					this.HaveControl=0;
				}
		}

	}


		/// <summary>
		/// Draws through tg rather than e.Graphics. It paints a raised frame (light left and top,
		/// dark right and bottom), then every key in its up colour, with key 0 in bold.
		/// </summary>
		protected override void OnPaint(System.Windows.Forms.PaintEventArgs e) {

			this.Brush.Color=System.Drawing.Color.Black;

			penRect.Color=LBorder;
			this.tg.DrawLine(this.penRect,1,this.Height-2,1,1);
			this.tg.DrawLine(this.penRect,1,1,this.Width-2,1);

			penRect.Color=DBorder;
			this.tg.DrawLine(this.penRect,this.Width-2,1,this.Width-2,this.Height-2);
			this.tg.DrawLine(this.penRect,this.Width-2,this.Height-2,1,this.Height-2);


			for (int i=0;i<=this.xpos.Length-1;i++) {

				this.Brush.Color=this.BUPColor;
				// Each key is a 10x10 fill and a 9x9 outline in the light border colour, then its
				// bottom and right edges are redrawn dark so the key looks raised.
				this.tg.FillRectangle(this.Brush,this.xpos[i],this.ypos[i],10,10);

				this.penRect.Color=this.BLBorder;
				this.tg.DrawRectangle(this.penRect,this.xpos[i],this.ypos[i],9,9);

				this.penRect.Color=this.BDBorder;
				this.tg.DrawLine(this.penRect,this.xpos[i],this.ypos[i]+9,this.xpos[i]+9,this.ypos[i]+9);
				this.tg.DrawLine(this.penRect,this.xpos[i]+9,this.ypos[i],this.xpos[i]+9,this.ypos[i]+9);

				this.Brush.Color=System.Drawing.Color.Black;
				if (i == 0)
					this.tg.DrawString(this.sdat[i],this.fntb,this.Brush,this.xpos[i]+2,this.ypos[i]+1);
				else
					this.tg.DrawString(this.sdat[i],this.fnt,this.Brush,this.xpos[i]+2,this.ypos[i]+1);

			}

			return;

		}

		/// <summary>
		/// The hit test is inclusive at both ends, so key 0 covers x and y 4 to 14 and the next key
		/// starts at 15. A point matches at most one key, and a tap outside the keys draws nothing.
		/// </summary>
		protected override void OnMouseDown(System.Windows.Forms.MouseEventArgs e) {

			if (this.HaveControl != 1) return;

			int ti;

			mousex=e.X;
			mousey=e.Y;

			for (ti=0;ti<=this.xpos.Length-1;ti++)
			if ((e.X >= this.xpos[ti]) && (e.X <= (this.xpos[ti]+10)) &&
									 (e.Y >= this.ypos[ti]) && (e.Y <= (this.ypos[ti]+10))) {

				// Only repaints the pressed key in BDNColor; no text is inserted until mouse up.
				this.Brush.Color=this.BDNColor;
				this.tg.FillRectangle(this.Brush,this.xpos[ti],this.ypos[ti],10,10);

				this.penRect.Color=this.BLBorder;
				this.tg.DrawRectangle(this.penRect,this.xpos[ti],this.ypos[ti],9,9);

				this.penRect.Color=this.BDBorder;
				this.tg.DrawLine(this.penRect,this.xpos[ti],this.ypos[ti]+9,this.xpos[ti]+9,this.ypos[ti]+9);
				this.tg.DrawLine(this.penRect,this.xpos[ti]+9,this.ypos[ti],this.xpos[ti]+9,this.ypos[ti]+9);

				this.Brush.Color=System.Drawing.Color.Black;
				if (ti == 0)
					this.tg.DrawString(this.sdat[ti],this.fntb,this.Brush,this.xpos[ti]+2,this.ypos[ti]+1);
				else
					this.tg.DrawString(this.sdat[ti],this.fnt,this.Brush,this.xpos[ti]+2,this.ypos[ti]+1);

				}

			return;

		}

		/// <summary>
		/// Acts on the key under the mouse-down point: it redraws that key in the up colour, then
		/// either toggles key 0 or inserts the key's label.
		/// </summary>
		protected override void OnMouseUp(System.Windows.Forms.MouseEventArgs e) {

			if (this.HaveControl != 1) return;

			int ti;


			for (ti=0;ti<=this.xpos.Length-1;ti++)
			if ((this.mousex >= this.xpos[ti]) && (this.mousex <= (this.xpos[ti]+10)) &&
									 (this.mousey >= this.ypos[ti]) && (this.mousey <= (this.ypos[ti]+10))) {

				this.Brush.Color=this.BUPColor;
				this.tg.FillRectangle(this.Brush,this.xpos[ti],this.ypos[ti],10,10);

				this.penRect.Color=this.BLBorder;
				this.tg.DrawRectangle(this.penRect,this.xpos[ti],this.ypos[ti],9,9);

				this.penRect.Color=this.BDBorder;
				this.tg.DrawLine(this.penRect,this.xpos[ti],this.ypos[ti]+9,this.xpos[ti]+9,this.ypos[ti]+9);
				this.tg.DrawLine(this.penRect,this.xpos[ti]+9,this.ypos[ti],this.xpos[ti]+9,this.ypos[ti]+9);

				if (ti == 0) {
					// Flips both the label and tmode, so X becomes "/", tmode 0 and MultChange(0).
					// The label changes before the redraw below, so the new symbol shows at once.
					if (this.sdat[0] == "X") {
						this.sdat[0]="/";
						tmode=0;
						if (MultChange != null)
							MultChange(0);
						}
					else {
						this.sdat[0]="X";
						tmode=1;
						if (MultChange != null)
							MultChange(1);
						}
					}

				this.Brush.Color=System.Drawing.Color.Black;

				if (ti == 0)
					this.tg.DrawString(this.sdat[ti],this.fntb,this.Brush,this.xpos[ti]+2,this.ypos[ti]+1);
				else
					this.tg.DrawString(this.sdat[ti],this.fnt,this.Brush,this.xpos[ti]+2,this.ypos[ti]+1);

				// Keys 1 to 11 replace the target box's selection with their label, or insert it
				// at the caret when nothing is selected; key 0 never types.
				if (ti > 0)
					this.CurControl.SelectedText=this.sdat[ti];


				// Stops after the first matching key.
				break;
				}

			return;

		}

	} // class CVKeyPad : System.Windows.Forms.Control

} // namespace SolveVex
