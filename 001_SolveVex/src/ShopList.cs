/*
 * Draws and edits a scrollable shopping list, one row per item with a check circle and a name,
 * kept in a KRDB store whose records each hold a 50-character name and an integer status. Setting
 * FileName loads the store into sItems, sorts it and works out the scroll limits. Each edit
 * (toggle, add, rename, delete, clear) writes the store and then redraws. UpdatedataAll paints
 * everything to an offscreen bitmap before copying it to the screen. Presses on the right-hand
 * strip drive OffSet through arrows, paging or a dragged thumb, and a press held 500 ms opens a
 * menu to remove the selected item or clear the list.
 */
using System;
using System.Drawing;
using System.Collections;
using System.Windows.Forms;
using System.IO;
using System.Runtime.InteropServices;


namespace SolveVex
{
	public class ShopList:System.Windows.Forms.Control
	{
		public delegate void ActionChangeEventHandler(int Value);
		public delegate void SelectionChangeEventHandler(int Value);
		/// <summary>
		/// Raised with 1 when a check circle is tapped, before the status flips.
		/// </summary>
		public event ActionChangeEventHandler ActionChange
		{
			add
			{
				ActionChangeEvent+=value;
			}
			remove
			{
				ActionChangeEvent-=value;
			}
		}
		/// <summary>
		/// Raised with the new index when a tap in the name column picks a different row than
		/// before.
		/// </summary>
		public event SelectionChangeEventHandler SelectionChange
		{
			add
			{
				SelectionChangeEvent+=value;
			}
			remove
			{
				SelectionChangeEvent-=value;
			}
		}
		/// <summary>
		/// Stays 0 until the constructor ends. Setting Size early in the constructor raises
		/// OnResize before bm and tg exist, and this check keeps OnResize from disposing them.
		/// </summary>
		private int FormLoading=0;
		/// <summary>
		/// Index of the item drawn in the top row, kept between 0 and MaxOffset.
		/// </summary>
		private int OffSet=0;
		/// <summary>
		/// This and the next three flags are 1 while the stylus is held on an arrow or a paging
		/// zone; OnMouseUp clears them, which ends the repeat loop in OnMouseDown.
		/// </summary>
		private int UpArrowDown=0;
		private int DownArrowDown=0;
		private int BigUpDown=0;
		private int BigDownDown=0;
		private int DragDown=0;
		/// <summary>
		/// Press y and the OffSet at press time; OnMouseMove measures a thumb drag from these.
		/// </summary>
		private int DragStart=0;
		private int OrgOffset=0;
		/// <summary>
		/// Point of the last press; Tick opens the menu there.
		/// </summary>
		public int FormMX=0;
		public int FormMY=0;
		private int CharHeight=12;
		/// <summary>
		/// Full rows that fit, (Height-1)/CharHeight; the drawing loops run to it inclusive, so a
		/// partly visible extra row is drawn too.
		/// </summary>
		private int MaxDisplay=0;
		private int MaxOffset=0;
		/// <summary>
		/// Count of live entries at the front of sItems; slots past it are ignored.
		/// </summary>
		private int Records=0;
		/// <summary>
		/// Pixels of thumb travel per item of offset.
		/// </summary>
		private float MaxDragUnits=0;
		private Graphics tg=null;
		private Graphics tgscreen=null;
		private System.Drawing.Point[] UpArrow=new System.Drawing.Point[4];
		private System.Drawing.Point[] DownArrow=new System.Drawing.Point[4];
		private Pen BlackPen=null;
		private Pen DarkPen=null;
		private SolidBrush BackBrush=null;
		private SolidBrush ForeBrush=null;
		private SolidBrush SliderBrush=null;
		private SolidBrush SliderBG=null;
		private SolidBrush CheckBrushNo=null;
		private SolidBrush CheckBrushYes=null;
		private SolidBrush SelectBGBrush=null;
		private SolidBrush SelectForeBrush=null;
		private Pen SliderPen=null;
		private SolidBrush BlackBrush=null;
		private SolidBrush WhiteBrush=null;
		private Bitmap bm=null;
		private Bitmap chbox=null;
		/// <summary>
		/// 8x8 target for the check mark at x 4, matching the circle drawn there; only Y changes
		/// per row.
		/// </summary>
		private System.Drawing.Rectangle targrect=new System.Drawing.Rectangle();
		private System.Drawing.Imaging.ImageAttributes ia=new System.Drawing.Imaging.ImageAttributes();
		private string mFileName;
		private ContextMenu PopMenu;
		private MenuItem DeleteMenu;
		private MenuItem ClearMenu;
		/// <summary>
		/// Only these properties read mAutoHide and mAutoSort; sorting reads Game.AutoHide and
		/// Game.AutoSort.
		/// </summary>
		public int mAutoHide=1;
		public int mAutoSort=1;
		/// <summary>
		/// One 500 ms timer, started on each press and stopped on release or on its first tick.
		/// </summary>
		public static System.Windows.Forms.Timer tmr=null;
		private ActionChangeEventHandler ActionChangeEvent;
		private SelectionChangeEventHandler SelectionChangeEvent;
		/// <summary>
		/// This is -2 before any tap and -1 after a tap below the last row or a delete. Any
		/// negative value means no selection: SelectedRecordItem returns "" and Remove does nothing.
		/// </summary>
		private int LastSelected=-2;
		/// <summary>
		/// Status 0 is unchecked and 1 checked, and DeleteRecord briefly sets 10 to mark an item
		/// for removal. Record is the item's 1-based record number in the store, which stays valid
		/// after sorting moves the item.
		/// </summary>
		public struct ShopItems:IComparable
		{
			public string ItemName;
			public int Status;
			public int Selected;
			public int Record;
			/// <summary>
			/// Builds a key by prefixing the name with A, or with Z for a nonzero status when
			/// AutoHide is 1. Example: unchecked Milk gives AMilk and checked Bread gives ZBread,
			/// so Milk sorts first. With AutoHide 0 both get A and only names decide.
			/// </summary>
			public int CompareTo(object obj)
			{
				string trem;
				string tx="";
				string ty="";
				if(Game.AutoHide==1)
				{
					if(Status==0)
					{
						trem="A";
					}
					else
					{
						trem="Z";
					}
				}
				else
				{
					trem="A";
				}
				ty=trem+ItemName;
				if(Game.AutoHide==1)
				{
					if(((ShopItems)obj).Status==0)
					{
						trem="A";
					}
					else
					{
						trem="Z";
					}
				}
				else
				{
					trem="A";
				}
				tx=trem+((ShopItems)obj).ItemName;
				return string.Compare(ty,tx);
			}
		}
		/// <summary>
		/// Starts with 5 slots and grows through ResizeItems.
		/// </summary>
		public ShopItems[] sItems=new ShopItems[5];
		/// <summary>
		/// Reverses the argument order to give descending order.
		/// </summary>
		public class DescendingComparer:IComparer
		{
			int IComparer.Compare(Object x, Object y)
			{
				return((new CaseInsensitiveComparer()).Compare(y, x));
			} 
		}
		/// <summary>
		/// Used by SortList; CaseInsensitiveComparer passes non-string values on to their
		/// IComparable, so ShopItems.CompareTo decides the order.
		/// </summary>
		public class AscendingComparer:IComparer
		{
			int IComparer.Compare(Object x, Object y)
			{
				return((new CaseInsensitiveComparer()).Compare(x, y));
			} 
		}

		public ShopList()
		{
			// The bitmap below is sized from this, and OnResize recreates it whenever the size
			// changes.
			this.Size=new System.Drawing.Size(100,100);
			bm=new Bitmap(this.Width,this.Height);

			this.chbox=SolveVex.Support.GetResourceBitmap("BitMaps.chbox.bmp");


			this.tg=Graphics.FromImage(bm);
			this.tgscreen=this.CreateGraphics();
			this.SliderBrush=new SolidBrush(System.Drawing.Color.DarkGray);
			this.SliderBG=new SolidBrush(System.Drawing.Color.White);
			this.SliderPen=new Pen(System.Drawing.Color.Black);
			this.BackBrush=new SolidBrush(this.BackColor);
			this.BlackBrush=new SolidBrush(System.Drawing.Color.Black);
			this.WhiteBrush=new SolidBrush(System.Drawing.Color.White);
			this.ForeBrush=new SolidBrush(this.ForeColor);
			this.CheckBrushNo=new SolidBrush(System.Drawing.Color.White);
			this.CheckBrushYes=new SolidBrush(System.Drawing.Color.Red);
			this.SelectBGBrush=new SolidBrush(System.Drawing.Color.Blue);
			this.SelectForeBrush=new SolidBrush(System.Drawing.Color.White);
			this.BlackPen=new Pen(System.Drawing.Color.Black);
			this.DarkPen=new Pen(System.Drawing.Color.FromArgb(220,220,153));
			this.targrect.X=4;
			this.targrect.Y=4;
			this.targrect.Width=8;
			this.targrect.Height=8;
			// White pixels of chbox become transparent when drawn with ia.
			this.ia.SetColorKey(System.Drawing.Color.White,System.Drawing.Color.White);
			tmr = new System.Windows.Forms.Timer();
			tmr.Tick += new EventHandler(Tick);
			tmr.Interval=500;
			tmr.Enabled=false;
			PopMenu=new ContextMenu();
			DeleteMenu=new MenuItem();
			PopMenu.MenuItems.Add(DeleteMenu);
			DeleteMenu.Text="Remove Selected Entry";
			DeleteMenu.Click+=new EventHandler(DeleteMenu_Click);
			ClearMenu=new MenuItem();
			PopMenu.MenuItems.Add(ClearMenu);
			ClearMenu.Text="Clear List";
			ClearMenu.Click+=new EventHandler(ClearMenu_Click);
			// Set last, so OnPaint and OnResize act only once every field above exists.
			this.FormLoading=1;
		}
		private void ShopList_Load(object sender, System.EventArgs e)
		{
			this.FormLoading=2;
		}
		~ShopList()
		{
			this.tg.Dispose();
			this.tgscreen.Dispose();
			this.BlackPen.Dispose();
			this.DarkPen.Dispose();
			this.SliderBrush.Dispose();
			this.SliderPen.Dispose();
			this.SliderBG.Dispose();
			this.BackBrush.Dispose();
			this.CheckBrushNo.Dispose();
			this.CheckBrushYes.Dispose();
			this.SelectBGBrush.Dispose();
			this.SelectForeBrush.Dispose();
			this.WhiteBrush.Dispose();
			this.BlackBrush.Dispose();
			this.ForeBrush.Dispose();

			this.bm.Dispose();
		}
	  [DllImport("coredll.dll")]
	  private static extern IntPtr SetCapture(IntPtr hWnd);
	  [DllImport("coredll.dll")]
	  private static extern IntPtr GetCapture();
	  #region SHRecognizeGesture
	  [DllImport("aygshell.dll")]
	  private static extern uint SHRecognizeGesture(SHRGINFO shrg);
	  private const uint GN_CONTEXTMENU = 1000;
	  private const uint SHRG_RETURNCMD = 0x00000001;
	  private const uint SHRG_NOTIFYPARENT = 0x00000002;
	  private const uint SHRG_LONGDELAY = 0x00000008;
	  private const uint SHRG_NOANIMATION = 0x00000010;
	  /// <summary>
	  /// Sequential layout matches the native structure; as a class it is marshalled by reference.
	  /// </summary>
	  [StructLayout(LayoutKind.Sequential)]
	  private class SHRGINFO
	  {
		  public UInt32 cbSize = 0;
		  public IntPtr hwndClient = IntPtr.Zero;
		  public int x = 0;
		  public int y = 0;
		  public UInt32 dwFlags = 0; 
	  }
	  /// <summary>
	  /// Row i shows sItems[i+OffSet] with its text at y i*12+1 and a separator at i*12+13.
	  /// Example: with OffSet 3, row 0 shows sItems[3].
	  /// </summary>
	  private void UpdatedataAll()
			{
				int i;
				this.tg.FillRectangle(this.BackBrush,0,0,this.Width,this.Height);
				for(i=0;i<=MaxDisplay;i++)
				{
					this.tg.DrawLine(this.DarkPen,14,i*CharHeight+13,Width-4,i*CharHeight+13);
				}
				for(i=0;i<=MaxDisplay;i++)
				{
					// Rows past the last item keep only their separator.
					if((i+OffSet)<Records)
					{
						if(this.sItems[i+OffSet].Selected==0)
						{
							this.tg.DrawString(this.sItems[i+OffSet].ItemName,this.Font,this.ForeBrush,14,i*CharHeight+1);
						}
						else
						{
							this.tg.FillRectangle(SelectBGBrush,1,i*CharHeight+1,Width,CharHeight+1);
							this.tg.DrawString(this.sItems[i+OffSet].ItemName,this.Font,this.SelectForeBrush,14,i*CharHeight+1);
						}
						// Both branches draw an empty circle; a nonzero status adds the chbox mark
						// over it.
						if(this.sItems[i+OffSet].Status==0)
						{
							tg.FillEllipse(this.CheckBrushNo,4,i*CharHeight+3,8,8);
							tg.DrawEllipse(this.DarkPen,4,i*CharHeight+3,8,8);
						}
						else
						{
							tg.FillEllipse(this.CheckBrushNo,4,i*CharHeight+3,8,8);
							tg.DrawEllipse(this.DarkPen,4,i*CharHeight+3,8,8);
							this.targrect.Y=i*CharHeight+3;
							tg.DrawImage(this.chbox,this.targrect,0,0,8,8,System.Drawing.GraphicsUnit.Pixel,this.ia);
						}

					}
				}
				// The 12-pixel strip at the right is drawn only when items overflow. Example:
				// Height 100 and MaxOffset 8 give MaxDragUnits 8, so at OffSet 8 the thumb starts
				// at y 76 and ends just above the down arrow at 87.
				if(MaxOffset>0)
				{
					tg.DrawRectangle(this.BlackPen,Width-12,0,12,Height-1);
					tg.FillRectangle(this.SliderBG,Width-11,1,10,Height-2);
					// A pressed arrow is drawn inverted, as a white triangle on black.
					if(UpArrowDown==1)
					{
						tg.DrawRectangle(this.BlackPen,Width-12,0,11,12);
						tg.FillRectangle(this.BlackBrush,Width-11,1,10,11);
						tg.FillPolygon(this.WhiteBrush,this.UpArrow);
					}
					else
					{
						tg.DrawRectangle(this.BlackPen,Width-12,0,11,12);
						tg.FillRectangle(this.SliderBrush,Width-11,1,10,11);
						tg.FillPolygon(this.BlackBrush,this.UpArrow);
					}
					if(this.DownArrowDown==1)
					{
						tg.DrawRectangle(this.BlackPen,Width-12,Height-13,11,12);
						tg.FillRectangle(this.BlackBrush,Width-11,Height-12,10,11);
						tg.FillPolygon(this.WhiteBrush,this.DownArrow);
					}
					else
					{
						tg.DrawRectangle(this.BlackPen,Width-12,Height-13,11,12);
						tg.FillRectangle(this.SliderBrush,Width-11,Height-12,10,11);
						tg.FillPolygon(this.BlackBrush,this.DownArrow);
					}

					tg.FillRectangle(this.SliderBrush,Width-12,Convert.ToInt32(OffSet*MaxDragUnits+12),11,11);
					tg.DrawRectangle(this.BlackPen,Width-12,Convert.ToInt32(OffSet*MaxDragUnits+12),11,11);
					tg.DrawLine(this.BlackPen,Width-9,Convert.ToInt32(OffSet*MaxDragUnits+16),Width-4,Convert.ToInt32(OffSet*MaxDragUnits+16));
					tg.DrawLine(this.BlackPen,Width-9,Convert.ToInt32(OffSet*MaxDragUnits+18),Width-4,Convert.ToInt32(OffSet*MaxDragUnits+18));
				}
				tg.DrawRectangle(this.BlackPen,0,0,this.Width-1,Height-1);
				tgscreen.DrawImage(bm,0,0);
			}
		/// <summary>
		/// Example: Height 100 gives MaxDisplay 99/12 = 8. With 20 records, MaxOffset is 12 and
		/// MaxDragUnits is 64/12, about 5.3. Height-36 leaves out the two 12-pixel arrows and the
		/// 12-pixel thumb. With 8 records or fewer, there is no scrolling and OffSet returns to 0.
		/// </summary>
		private void SetMaxOffset()
		{
			CharHeight=12;
			MaxDisplay=(Height-1)/CharHeight;
			MaxOffset=Records-MaxDisplay;
			if(MaxOffset<=0)
			{
				MaxOffset=0;
				MaxDragUnits=0;
				OffSet=0;
			}
			else
			{
				MaxDragUnits=(float)(Height-36)/MaxOffset;
				if(OffSet>MaxOffset)
				{
					OffSet=MaxOffset;
				}
			}
		}
		/// <summary>
		/// Array index i holds record i+1. Records is zeroed first so that a failed open leaves an
		/// empty list. There is no redraw here; ForceRead and DeleteRecord redraw after calling
		/// this.
		/// </summary>
		private void ReadList()
		{
			int i;
			KRDB kdb=new KRDB();
			kdb.AddStringField(50);
			kdb.AddIntegerField();
			Records=0;
			if(kdb.OpenDatabase(Support.apppath()+FileName,FileMode.OpenOrCreate)==0)
			{
				return;
			}
			Records=kdb.RecordCount();
			for(i=0;i<Records;i++)
			{
				kdb.ReadRecord(i+1);
				if(i>=sItems.Length)
				{
					// Growing to Records+10 leaves room for every remaining record in one step.
					ResizeItems(Records+10);
				}
				this.sItems[i].ItemName=kdb.StrField(0);
				this.sItems[i].Status=kdb.IntField(1);
				this.sItems[i].Selected=0;
				this.sItems[i].Record=i+1;
			}
			kdb.CloseDatabase();
			SortList();
			SetMaxOffset();
		}
		private void SortList()
		{
			// With AutoHide 1 the list is still sorted even when AutoSort is 0, since CompareTo
			// also orders by name.
			if(Game.AutoSort==0 && Game.AutoHide==0)
			{
				return;
			}
			IComparer comparer=new AscendingComparer();
			Array.Sort(sItems,0,Records,comparer);
			// The selection follows its item to its new index.
			for(int i=0;i<Records;i++)
			{
				if(sItems[i].Selected==1)
				{
					LastSelected=i;
				}
			}
		}

		/// <summary>
		/// The count comes from the store, not from memory. Items are written in their current
		/// array order to records 1 up to that count, and each keeps its new record number.
		/// </summary>
		public void Save()
		{
			int i;
			KRDB kdb=new KRDB();
			kdb.AddStringField(50);
			kdb.AddIntegerField();
			if(kdb.OpenDatabase(Support.apppath()+FileName,FileMode.OpenOrCreate)==0)
			{
				return;
			}
			Records=kdb.RecordCount();
			for(i=0;i<Records;i++)
			{
				kdb.SetStrField(0,this.sItems[i].ItemName);
				kdb.SetIntField(1,this.sItems[i].Status);
				kdb.WriteCurrentRecord(i+1);
				this.sItems[i].Record=i+1;
			}
			kdb.CloseDatabase();
		}
		/// <summary>
		/// trecord is an array index; the write goes to the item's own Record number. If
		/// OpenDatabase returns 0, only the in-memory item has changed.
		/// </summary>
		public void UpdateRecord(int trecord)
		{
			KRDB kdb=new KRDB();
			kdb.AddStringField(50);
			kdb.AddIntegerField();
			if(kdb.OpenDatabase(Support.apppath()+FileName,FileMode.Open)==0)
			{
				return;
			}
			kdb.SetStrField(0,this.sItems[trecord].ItemName);
			kdb.SetIntField(1,this.sItems[trecord].Status);
			kdb.WriteCurrentRecord(this.sItems[trecord].Record);
			kdb.CloseDatabase();
		}

		/// <summary>
		/// Example: with 4 items the new one goes to index 4 as record 5. It is written before
		/// sorting, because the sort can move it away from index trec.
		/// </summary>
		public void AddRecord(string tdata)
		{
			int trec=Records;
			this.Records++;
			if(trec>=this.sItems.Length)
			{
				ResizeItems(trec+10);
			}
			this.sItems[trec].Selected=0;
			this.sItems[trec].Record=Records;
			this.sItems[trec].ItemName=tdata;
			this.sItems[trec].Status=0;
			UpdateRecord(trec);
			SortList();
			SetMaxOffset();
			UpdatedataAll();
		}
		/// <summary>
		/// Setting this reloads the list at once but does not redraw.
		/// </summary>
		public string FileName
		{
			get
			{
				return this.mFileName;
			}
			set
			{
				this.mFileName=value;
				ReadList();
			}
		}
		/// <summary>
		/// Callers always pass a size larger than the current array, which Array.Copy needs so that
		/// the old entries fit.
		/// </summary>
		private void ResizeItems(int newSize)
		{
			ShopItems[] tsItems=new ShopItems[newSize];
			Array.Copy(sItems,0,tsItems,0,sItems.Length);
			sItems=tsItems;
		}
		/// <summary>
		/// The brush is updated too, so the next redraw uses the new color.
		/// </summary>
		public override System.Drawing.Color BackColor
		{
			set
			{
				base.BackColor=value;
				this.BackBrush.Color=this.BackColor;
			}
		}
		public override System.Drawing.Color ForeColor
		{
			set
			{
				base.ForeColor=value;
				this.ForeBrush.Color=this.ForeColor;
			}
		}
		public System.Drawing.Color CheckColorYes
		{
			get
			{
				return this.CheckBrushYes.Color;
			}
			set
			{
				this.CheckBrushYes.Color=value;
			}
		}
		/// <summary>
		/// CheckBrushNo fills every circle, whether the item is checked or not.
		/// </summary>
		public System.Drawing.Color CheckColorNo
		{
			get
			{
				return this.CheckBrushNo.Color;
			}
			set
			{
				this.CheckBrushNo.Color=value;
			}
		}
		/// <summary>
		/// tRecord is an array index. The store is rebuilt from scratch without the marked item,
		/// then reloaded so that indices and record numbers line up again. Example: deleting index
		/// 2 of 5 writes indices 0, 1, 3 and 4 as records 1 to 4.
		/// </summary>
		public void DeleteRecord(int tRecord)
		{
			if(tRecord<0)
			{
				return;
			}
			sItems[tRecord].Status=10;
			KRDB kdb=new KRDB();
			kdb.AddStringField(50);
			kdb.AddIntegerField();
			if(kdb.OpenDatabase(Support.apppath()+FileName,FileMode.Create)==0)
			{
				return;
			}
			int i;
			int j=1;
			for(i=0;i<Records;i++)
			{
				if(sItems[i].Status!=10)
				{
					kdb.SetStrField(0,this.sItems[i].ItemName);
					kdb.SetIntField(1,this.sItems[i].Status);
					kdb.WriteCurrentRecord(j);
					j++;
				}
			}
			kdb.CloseDatabase();
			// The reload clears every selection, so none is left to remove.
			LastSelected=-1;
			ReadList();
			UpdatedataAll();
		}

		public void ForceRead()
		{
			ReadList();
			UpdatedataAll();
		}
		/// <summary>
		/// FileMode.Create empties the store; the old array slots are left in place but ignored
		/// once Records is 0.
		/// </summary>
		public void ClearList()
		{
			KRDB kdb=new KRDB();
			kdb.AddStringField(50);
			kdb.AddIntegerField();
			if(kdb.OpenDatabase(Support.apppath()+FileName,FileMode.Create)==0)
			{
				return;
			}
			this.Records=0;
			kdb.CloseDatabase();
			SetMaxOffset();
			UpdatedataAll();
		}
		public int AutoHide
		{
			get
			{
				return this.mAutoHide;
			}
			set
			{
				mAutoHide=value;
			}
		}
		public int AutoSort
		{
			get
			{
				return this.mAutoSort;
			}
			set
			{
				mAutoSort=value;
			}
		}
		/// <summary>
		/// Array index of the selected row; setting it does not change the highlight.
		/// </summary>
		public int SelectedRecord
		{
			get
			{
				return LastSelected;
			}
			set
			{
				LastSelected=value;
			}
		}
		public string SelectedRecordItem
		{
			get
			{
				if(LastSelected<0)
				{
					return("");
				}
				return(sItems[LastSelected].ItemName);
			}
			// Renames in memory, writes the store and redraws, with no resort.
			set
			{
				sItems[LastSelected].ItemName=value;
				UpdateRecord(LastSelected);
				UpdatedataAll();
			}
		}
		public int RecordCount
		{
			get
			{
				return Records;
			}
		}
		/// <summary>
		/// Disables the timer first so the menu opens only once per hold.
		/// </summary>
		private void Tick(object sender, System.EventArgs e)
		{
			tmr.Enabled=false;
			PopMenu.Show(this,new Point(FormMX,FormMY));
		}
		protected override void OnPaint(PaintEventArgs e)
		{
			if(this.FormLoading==0)
			{
				return;
			}
			UpdatedataAll();
		}
		/// <summary>
		/// bm has a fixed size, so the bitmap and both Graphics are rebuilt at the new size. The
		/// arrow triangles follow the right and bottom edges: at Width 100, the up arrow spans x 89
		/// to 98 with its tip at (94,3).
		/// </summary>
		protected override void OnResize(System.EventArgs e)
		{
			Console.WriteLine("Resize "+FormLoading.ToString());
			if(this.FormLoading==0)
			{
				return;
			}
			this.bm.Dispose();
			this.tg.Dispose();
			this.tgscreen.Dispose();
			this.bm=new Bitmap(this.Width,this.Height);
			this.tg=Graphics.FromImage(bm);
			this.tgscreen=this.CreateGraphics();
			UpArrow[0].X=1+Width-12;
			UpArrow[1].X=10+Width-12;
			UpArrow[2].X=6+Width-12;
			UpArrow[3].X=1+Width-12;
			UpArrow[0].Y=8;
			UpArrow[1].Y=8;
			UpArrow[2].Y=3;
			UpArrow[3].Y=8;
			DownArrow[0].X=2+Width-12;
			DownArrow[1].X=10+Width-12;
			DownArrow[2].X=6+Width-12;
			DownArrow[3].X=2+Width-12;
			DownArrow[0].Y=9+Height-17;
			DownArrow[1].Y=9+Height-17;
			DownArrow[2].Y=13+Height-17;
			DownArrow[3].Y=9+Height-17;
			SetMaxOffset();
			UpdatedataAll();
		}
		/// <summary>
		/// Starts the hold timer, then sorts the press by x: 2 to 11 is the check column, 13 to
		/// Width-13 the name column, and the right strip the scroll bar.
		/// </summary>
		protected override void OnMouseDown(MouseEventArgs e)
		{
			FormMX=e.X;
			FormMY=e.Y;
			tmr.Enabled=true;
			RecognizeGesture(GetHWnd(this),e.X, e.Y);
			if(e.X>1 && e.X<12)
			{
				// Example: y 30 with OffSet 4 gives row 30/12 = 2, which is item 6.
				int i=(e.Y/CharHeight)+OffSet;
				if(i>=Records)
				{
					return;
				}
				if(ActionChangeEvent!=null)
				{
					ActionChangeEvent(1);
				}
				Game.checkit.Play();
				i=(e.Y/CharHeight)+OffSet;
				if(this.sItems[i].Status==0)
				{
					this.sItems[i].Status=1;
				}
				else
				{
					this.sItems[i].Status=0;
				}
				// Written before sorting, so i still points at the tapped item.
				UpdateRecord(i);
				SortList();
				UpdatedataAll();
				return;
			}
			if(e.X>12 && e.X<Width-12)
			{
				int oldselected=LastSelected;
				int i=(e.Y/CharHeight)+OffSet;
				// A tap below the last item clears every highlight.
				if(i>=Records)
				{
					LastSelected=-1;
					for(i=0;i<Records;i++)
					{
						this.sItems[i].Selected=0;
					}
					UpdatedataAll();
					base.OnMouseDown (e);
					return;
				}
				LastSelected=i;
				if(oldselected!=LastSelected)
				{
					if(SelectionChangeEvent!=null)
					{
						SelectionChangeEvent(LastSelected);
					}
				}
				// Every highlight is cleared first, so only the tapped row ends up highlighted.
				for(i=0;i<Records;i++)
				{
					this.sItems[i].Selected=0;
				}
				if(this.sItems[LastSelected].Selected==0)
				{
					this.sItems[LastSelected].Selected=1;
				}
				else
				{
					this.sItems[LastSelected].Selected=0;
				}
				UpdatedataAll();
				base.OnMouseDown (e);
				return;
			}
			// Hit box of the thumb, from its top to 12 pixels below.
			if(MaxOffset>0 && (e.X>(Width-12)) && e.X<Width && (e.Y>=Convert.ToInt32(OffSet*MaxDragUnits+12)) && (e.Y<=Convert.ToInt32(OffSet*MaxDragUnits+24)))
			{
				DragDown=1;
				DragStart=e.Y;
				OrgOffset=OffSet;
			}
			if((e.X>(Width-12)) && e.X<Width && (e.Y>0) && (e.Y<12))
			{
				UpArrowDown=1;
			}
			if((e.X>(Width-12)) && e.X<Width && (e.Y>(Height-12)) && (e.Y<Height))
			{
				DownArrowDown=1;
			}
			// Paging zones lie between an arrow and the thumb and move OffSet by 5 per step.
			if((e.X>(Width-12)) && e.X<Width && (e.Y>12) && (e.Y<(OffSet*MaxDragUnits+12)))
			{
				BigUpDown=1;
			}
			if((e.X>(Width-12)) && e.X<Width && (e.Y>(OffSet*MaxDragUnits+24)) && (e.Y<(Height-12)))
			{
				BigDownDown=1;
			}
			int count;
			int startTicks;
			int delta;
			int timedout;
			count=0;
			// Repeats one step while the flag is held. The first wait is 500 ms and later waits
			// 100 ms, so holding the down arrow steps at about 0, 500, 600, 700 ms. DoEvents lets
			// OnMouseUp run and clear the flags. The delta<0 test ends a wait if TickCount wraps.
			while((UpArrowDown==1) || (DownArrowDown==1) || (BigUpDown==1) || (BigDownDown==1))
			{
				if(UpArrowDown==1)
				{
					OffSet--;
					if(OffSet<0)
					{
						OffSet=0;
					}
					count++;
				}
				else if(DownArrowDown==1)
				{
					OffSet++;
					if(OffSet>MaxOffset)
					{
						OffSet=MaxOffset;
					}
					count++;
				}
				else if(BigUpDown==1)
				{
					OffSet=OffSet-5;
					if(OffSet<0)
					{
						OffSet=0;
					}
					count++;
				}
				else if(BigDownDown==1)
				{
					OffSet=OffSet+5;
					if(OffSet>MaxOffset)
					{
						OffSet=MaxOffset;
					}
					count++;
				}
				UpdatedataAll();
				Application.DoEvents();
				startTicks=Environment.TickCount;
				timedout=0;
				do
				{
					delta=Environment.TickCount-startTicks;
					if(count==1)
					{
						if(delta<0 || delta>500)
						{
							timedout=1;
							break;
						}
					}
					else
					{
						if(delta<0 || delta>100)
						{
							timedout=1;
							break;
						}
					}
					Application.DoEvents();
				}while((DownArrowDown+UpArrowDown+BigUpDown+BigDownDown)!=0);
				// The arrow and paging flags were cleared before the delay ended. OnMouseUp has
				// already redrawn.
				if(timedout==0)
				{
					return;
				}
			}
			// Reached after a thumb press, or after a step loop ends by timeout with no flag left.
			UpdatedataAll();
		}
		/// <summary>
		/// Stopping the timer here keeps a short tap from opening the menu.
		/// </summary>
		protected override void OnMouseUp(MouseEventArgs e)
		{
			tmr.Enabled=false;
			UpArrowDown=0;
			DownArrowDown=0;
			BigUpDown=0;
			BigDownDown=0;
			DragDown=0;
			UpdatedataAll();
			base.OnMouseUp (e);
		}
		/// <summary>
		/// DragDown is set only when MaxOffset&gt;0, so MaxDragUnits is nonzero here. Example:
		/// MaxDragUnits 8 and a 26-pixel drag from OffSet 3 give 3.25, which rounds to 3, so OffSet
		/// becomes 6, clamped to 0..MaxOffset.
		/// </summary>
		protected override void OnMouseMove(MouseEventArgs e)
		{
			int delta;
			int chgoffset;
			if(DragDown==1)
			{
				delta=e.Y-DragStart;
				chgoffset=OrgOffset+Convert.ToInt32(delta/MaxDragUnits);
				if(chgoffset<0)
				{
					chgoffset=0;
				}
				if(chgoffset>MaxOffset)
				{
					chgoffset=MaxOffset;
				}
				OffSet=chgoffset;
				UpdatedataAll();
			}
		}
		private void DeleteMenu_Click(object sender, System.EventArgs e)
		{
			if(SelectedRecord<0)
			{
				return;
			}
			DeleteRecord(this.SelectedRecord);
			Game.pin.Play();
		}
		private void ClearMenu_Click(object sender, System.EventArgs e)
		{
			// Only a Yes answer goes on to clear the list.
			DialogResult tdr=MessageBox.Show("Clear the Shopping List?","Clear Shopping List",MessageBoxButtons.YesNo,MessageBoxIcon.None,MessageBoxDefaultButton.Button1);
			if(tdr==DialogResult.No)
			{
				return;
			}
			Game.wosh.Play();
			ClearList();
		}
		/// <summary>
		/// cbSize comes from Marshal.SizeOf so the native side sees the right size. SHRG_RETURNCMD
		/// asks for the result to be returned instead of sent to a parent window.
		/// </summary>
		private bool RecognizeGesture(IntPtr hWnd, int x, int y)
		{
			SHRGINFO gestureInfo = new SHRGINFO();
			gestureInfo.cbSize = (UInt32) Marshal.SizeOf(gestureInfo);
			gestureInfo.hwndClient = hWnd;
			gestureInfo.x = x;
			gestureInfo.y = y;
			gestureInfo.dwFlags = SHRG_RETURNCMD;
	 
			return (SHRecognizeGesture(gestureInfo) == GN_CONTEXTMENU);
		}
		#endregion
		/// <summary>
		/// Reads the control's window handle by taking mouse capture for a moment and asking
		/// GetCapture, then gives capture back to its previous holder.
		/// </summary>
		private IntPtr GetHWnd(Control ctrl)
		{
			IntPtr orgHandle = GetCapture();
			ctrl.Capture = true;
			IntPtr rtn = GetCapture();
			ctrl.Capture = false;
			SetCapture(orgHandle);
			return rtn;
		}
	}
}
