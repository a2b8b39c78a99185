/*
 * Helpers used across the game. They start a process and play sounds through coredll.dll imports,
 * and give random integers, the application directory, path splitting and embedded bitmaps. They
 * also keep a per-slot counter in a KRDB file named "Counters" in the application directory.
 * PlaySound and GetCountersInc both build their file paths with apppath.
 */
using System;
using System.Drawing;
using System.Runtime.InteropServices;
using System.IO;

namespace SolveVex
{
    public class Support
    {

        /// <summary>
        /// The field order matters: the four ints are laid out in sequence and passed by reference
        /// to CreateProcess, which fills them with the new process and thread handles and IDs.
        /// </summary>
        public class ProcessInfo
        {
            public int Process;
            public int Thread;
            public int ProcessID;
            public int ThreadID;
            
        }

        
        /// <summary>
        /// The byte array is passed in the startup-info position, and ProcessInfo, being a class,
        /// is marshalled by reference so the native call can write into it.
        /// </summary>
        [DllImport("coredll.Dll", EntryPoint = "CreateProcess")]
        static extern private int CreateProcess(string strImageName, string strCmdLine,
            IntPtr pProcessAttributes, IntPtr pThreadAttributes,int bInheritsHandle, 
            int dwCreationFlags, IntPtr pEnvironment, IntPtr pCurrentDir, byte[] bArray, ProcessInfo oProc);

        [DllImport("coredll.Dll", EntryPoint = "CloseHandle")]
        static extern private int CloseHandle(int hObject);

        /// <summary>
        /// The values are bit flags meant to be combined with |, as PlaySound does with SND_ASYNC |
        /// SND_FILENAME.
        /// </summary>
        [Flags]
        public enum SoundFlags : int
        {
            SND_SYNC = 0x0000,  /* play synchronously (default) */
            SND_ASYNC = 0x0001,  /* play asynchronously */
            SND_NODEFAULT = 0x0002,  /* silence (!default) if sound not found */
            SND_MEMORY = 0x0004,  /* pszSound points to a memory file */
            SND_LOOP = 0x0008,  /* loop the sound until next sndPlaySound */
            SND_NOSTOP = 0x0010,  /* don't stop any currently playing sound */
            SND_NOWAIT = 0x00002000, /* don't wait if the driver is busy */
            SND_ALIAS = 0x00010000, /* name is a registry alias */
            SND_ALIAS_ID = 0x00110000, /* alias is a predefined ID */
            SND_FILENAME = 0x00020000, /* name is file name */
            SND_RESOURCE = 0x00040004  /* name is resource name or atom */
        }

        [DllImport("CoreDll.dll", EntryPoint = "PlaySound", SetLastError = true)]
        private static extern bool PlaySound(string pszSound, IntPtr hMod, SoundFlags sf);
 
        /// <summary>
        /// Launches the browser with tpath as its command line. The CreateProcess result is not
        /// checked, and the process and thread handles it gives are closed.
        /// </summary>
        public static void runie(string tpath)
        {

            ProcessInfo oProc = new ProcessInfo();
            string FilePath = "iexplore.exe";
            IntPtr pProcessAttributes  = IntPtr.Zero;
            IntPtr pThreadAttributes = IntPtr.Zero;
            int bInheritsHandle = 0;
            int dwCreationFlags = 0;
            IntPtr pEnvironment = IntPtr.Zero;
            IntPtr pCurrentDir = IntPtr.Zero;

            byte[] arry = {128};

            CreateProcess(FilePath, tpath, pProcessAttributes, pThreadAttributes,
            bInheritsHandle, dwCreationFlags, pEnvironment, pCurrentDir, arry, oProc);
            // Closing the handles only releases this program's references to them. The launched
            // browser keeps running.
            CloseHandle(oProc.Process);
            CloseHandle(oProc.Thread);





        }

        /// <summary>
        /// One shared Random is used so that repeated calls continue a single sequence instead of
        /// reseeding each time.
        /// </summary>
        public static Random grnd = new Random();

        public static int rnd(int tmin, int tmax)
        {
            // Both bounds are inclusive because Next excludes its upper bound. For example, rnd(1,
            // 6) calls Next(1, 7) and yields 1 through 6.
            return grnd.Next(tmin, tmax + 1);
        }


        public static string apppath()
        {
            // CodeBase is a URI. LocalPath turns it into a file path, and GetDirectoryName drops
            // the assembly's file name.
            string codeBase = System.Reflection.Assembly.GetExecutingAssembly().GetName().CodeBase;
            string pname = System.IO.Path.GetDirectoryName(new Uri(codeBase).LocalPath);
            // The trailing backslash lets callers append a file name directly.
            return pname + "\\";
        }

        public static string getdir(string dat)
        {
            // A null dat throws here, outside the try block, so the exception reaches the caller.
            int nlen = dat.Length;
            int i;
            try
            {
                // The loop scans backward for the last backslash and keeps everything up to and
                // including it. For example, "\a\b.wav" gives "\a\", and a string with no
                // backslash gives "".
                for (i = nlen; i >= 1; i--)
                {
                    if (dat.Substring(i - 1, 1) == "\\")
                    {
                        return (dat.Substring(0, i));
                    }
                }
                return "";
            }
            catch
            {
                return "";
            }
        }

        public static int GetCountersInc(int ctr)
        {
            int reccnt, ierr, i;

            KRDB cntfile = new KRDB();             /* crace counter file   */
            cntfile.AddIntegerField();
            // A return of 0 from OpenDatabase is treated as failure to open, which triggers
            // creation of a new file.
            ierr = cntfile.OpenDatabase(apppath() + "Counters", FileMode.Open);
            if (ierr == 0)
            {
                ierr = cntfile.OpenDatabase(apppath() + "Counters", FileMode.Create);
                if (ierr == 0)
                {	/*  no dat file, and no cnt file   */
                    return 0;
                }
                // A new file gets records 1 to 20 set to zero. Only that range of ctr is
                // initialised, and then slot ctr is set to 1 and 1 is returned.
                for (i = 1; i <= 20; i++)
                {
                    cntfile.SetIntField(0,0 );
                    cntfile.WriteCurrentRecord( i);
                }
                cntfile.SetIntField( 0, 1);
                cntfile.WriteCurrentRecord( ctr);
                cntfile.CloseDatabase();
                return 1;
            }
            // For an existing file, the slot is read, incremented and written back, and the new
            // count is returned. For example, a stored 4 becomes 5.
            cntfile.ReadRecord( ctr);
            reccnt = cntfile.IntField( 0);
            reccnt++;
            cntfile.SetIntField( 0, reccnt);
            cntfile.WriteCurrentRecord( ctr);
            cntfile.CloseDatabase();
            return reccnt;

        }
         

        public static string getfile(string dat)
        {
            int nlen = dat.Length;
            int i;
            try
            {
                for (i = nlen; i >= 1; i--)
                {
                    if (dat.Substring(i - 1, 1) == "\\")
                    {
                        // This returns the text after the last backslash, so "\a\b.wav" gives
                        // "b.wav". A trailing backslash or a string with no backslash gives "".
                        return (dat.Substring(i, (nlen - i)));
                    }
                }
                return "";
            }
            catch
            {
                return "";
            }
        }

        public static void PlaySound(string tFile)
        {
            // A SoundFlg of zero mutes all sounds played through this method.
            if (Game.SoundFlg == 0)
            {
                return;
            }
            // This calls the native import, since its argument types differ from this wrapper's.
            // SND_ASYNC returns at once, and the file name is taken relative to the application
            // directory.
            PlaySound(apppath() + tFile, IntPtr.Zero, SoundFlags.SND_ASYNC | SoundFlags.SND_FILENAME);

        }


        public static Bitmap GetResourceBitmap(string tfile)
        {
            string ns1 = System.Reflection.Assembly.GetExecutingAssembly().GetName().Name;
            // Resource names are formed as the assembly name, a dot, and tfile.
            Stream st = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(ns1 + "." + tfile);
            try
            {
                // Any exception while building the bitmap, for example when the resource is not
                // found or the stream is unreadable, is swallowed, so callers must check for null.
                return new Bitmap(st);
            }
            catch
            {
                return null;
            }
        }

    }
}
