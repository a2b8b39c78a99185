using System;
using System.IO;
using System.Reflection;

namespace SolveVex
{
	/// <summary>
	/// Plays a WAV embedded in the assembly, keeping the whole file in memory.
	/// </summary>
	public class PPCSounds
	{
		[System.Runtime.InteropServices.DllImport("coredll.Dll")]
		public static extern bool PlaySound(IntPtr rsc,IntPtr hMod,uint dwFlags);
		[System.Runtime.InteropServices.DllImport("coredll.Dll")]
		public static extern bool PlaySound(byte[] data,IntPtr hMod,uint dwFlags);
		[System.Runtime.InteropServices.DllImport("coredll.Dll")]
		static extern bool PlaySound(string pszSound,IntPtr hMod,uint dwFlags);

		const uint SND_SYNC         =0x0000 /* Play synchronously (Default) */;
		const uint SND_ASYNC        =0x0001 /* Play asynchronously */;
		const uint SND_NODEFAULT    =0x0002 /* SND Don't use default if given does not exist */;
		const uint SND_MEMORY       =0x0004 /* SND is a memory file */;
		const uint SND_LOOP         =0x0008 /* Loop the sound until next call*/;
		const uint SND_NOSTOP       =0x0010 /* Do not stop any other sound currently playing*/;
		const uint SND_NOWAIT       =0x00002000 /* Don't wait if sound is busy */;
		const uint SND_ALIAS        =0x00010000 /*SND is an alias */;
		const uint SND_ALIAS_ID     =0x00110000 /*SND is a predefined alias id*/;
		const uint SND_FILENAME     =0x00020000 /*SND is a file name*/;
		const uint SND_RESOURCE     =0x00040004 /*SND is a resource name*/;

		private byte[] tbuffer;
		private System.Runtime.InteropServices.GCHandle pinned;
		public PPCSounds(string wav)
		{
			LoadResource(wav);
			// Asynchronous playback reads the buffer after PlaySound returns, so the buffer stays
			// pinned for the life of the sound.
			pinned=System.Runtime.InteropServices.GCHandle.Alloc(tbuffer,System.Runtime.InteropServices.GCHandleType.Pinned);
		}
		~PPCSounds()
		{
			pinned.Free();
		}
		private void LoadResource(string wav)
		{
			// Resource names are prefixed with the assembly name, for example "<assembly
			// name>.WaveFiles.click.wav".
			string nms=Assembly.GetExecutingAssembly().GetName().Name;
			Stream rs=Assembly.GetExecutingAssembly().GetManifestResourceStream(nms+"."+wav);
			// A missing resource leaves tbuffer null.
			if(rs==null)
			{
				return;
			}
			tbuffer=new byte[rs.Length];
			rs.Read(tbuffer,0,(int)rs.Length);
			rs.Close();
		}
		public void Play()
		{
			// Sound is off when Game.SoundFlg is 0.
			if(Game.SoundFlg==0)
			{
				return;
			}
			// SND_MEMORY treats the buffer as a complete WAV image. SND_ASYNC returns without
			// waiting for playback to finish.
			PlaySound(pinned.AddrOfPinnedObject(),IntPtr.Zero,SND_ASYNC | SND_MEMORY);
		}

	}
}
