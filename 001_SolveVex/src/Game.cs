/*
 * Holds app-wide state as static fields: option flags, a score, and one PPCSounds object per sound
 * effect that other classes play directly. SaveSettings and ReadSettings keep five of the flags in
 * a KRDB store named settings under the application path. The store has one integer field, with
 * one flag per record numbered 1 to 5 in a fixed order that both methods must keep the same.
 * AutoHide is not among the five.
 */
using System.IO;

namespace SolveVex
{
	public class Game
	{
		public Game()
		{
		}
		public static int Score = 0;
		public static string ProgName="AlroRia";
		public static string regname="krhah.dll";
		public static byte[] rpn=new byte[56];
		public static int RegFlg=0;
		/// <summary>
		/// When 0, PPCSounds.Play returns at once, so every effect goes silent.
		/// </summary>
		public static int SoundFlg=1;
		public static int AutoPid=1;
		public static int AutoSort=1;
		/// <summary>
		/// ShopItems.CompareTo reads this; at 1 it orders unchecked items before checked ones.
		/// </summary>
		public static int AutoHide=1;
		public static int AutoCap=1;
		public static int KeyClick=1;
		public static int LastList=0;
		public static int FileID=0;

		public static PPCSounds checkit=new PPCSounds("WaveFiles.check.wav");
		public static PPCSounds bad=new PPCSounds("WaveFiles.bad.wav");
		public static PPCSounds bell=new PPCSounds("WaveFiles.Bell.wav");
		public static PPCSounds ting=new PPCSounds("WaveFiles.Ting.wav");
		public static PPCSounds pin=new PPCSounds("WaveFiles.pin.wav");
		public static PPCSounds wosh=new PPCSounds("WaveFiles.wosh.wav");
		public static PPCSounds click=new PPCSounds("WaveFiles.click.wav");
		public static PPCSounds page=new PPCSounds("WaveFiles.page.wav");
		public static PPCSounds buttonpush=new PPCSounds("WaveFiles.ButtonPush.wav");
		public static PPCSounds keyclicksound=new PPCSounds("WaveFiles.KeyClick.wav");
		public static PPCSounds add=new PPCSounds("WaveFiles.Add.wav");
		public static PPCSounds tick=new PPCSounds("WaveFiles.tick.wav");
		public static void SaveSettings()
		{
			KRDB tdb=new KRDB();
			tdb.AddIntegerField();
			// A return of 0 from OpenDatabase ends the method with nothing written.
			if(tdb.OpenDatabase(Support.apppath()+"settings",FileMode.OpenOrCreate)==0)
			{
				return;
			}
			tdb.SetIntField(0,SoundFlg);
			tdb.WriteCurrentRecord(1);
			tdb.SetIntField(0,AutoPid);
			tdb.WriteCurrentRecord(2);
			tdb.SetIntField(0,AutoSort);
			tdb.WriteCurrentRecord(3);
			tdb.SetIntField(0,AutoCap);
			tdb.WriteCurrentRecord(4);
			tdb.SetIntField(0,KeyClick);
			tdb.WriteCurrentRecord(5);
			tdb.CloseDatabase();
		}
		public static void ReadSettings()
		{
			KRDB tdb=new KRDB();
			tdb.AddIntegerField();
			// On a failed open every flag keeps its current value.
			if(tdb.OpenDatabase(Support.apppath()+"settings",FileMode.OpenOrCreate)==0)
			{
				return;
			}
			tdb.ReadRecord(1);
			SoundFlg=tdb.IntField(0);
			tdb.ReadRecord(2);
			AutoPid=tdb.IntField(0);
			tdb.ReadRecord(3);
			AutoSort=tdb.IntField(0);
			tdb.ReadRecord(4);
			AutoCap=tdb.IntField(0);
			tdb.ReadRecord(5);
			KeyClick=tdb.IntField(0);
			tdb.CloseDatabase();
		}

	}
}
