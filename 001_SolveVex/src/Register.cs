/*
 * Keeps a demo period and a registration key in a binary file under \windows\ named by
 * Game.regname. CheckRegdat asks CheckDateFile for the stored first-run date and key, creating the
 * file on first use. It passes the key to CheckReg, and if that fails it counts the days since the
 * stored date. WriteReg later overwrites only the key slot and leaves the date alone.
 */
using System;
using System.IO;

namespace SolveVex
{
    public class Register
    {

        /// <summary>
        /// tregval receives the stored key after trimming. It is empty when the file was just
        /// created.
        /// </summary>
        public static string CheckRegdat(ref string tregval)
        {
            DateTime dt;
            string treg = "";
            dt = CheckDateFile(ref treg);
            tregval = treg;
            if (CheckReg(treg))
            {
                return "Registered";
            }
            else
            {
                // Abs makes a stored date in the future count the same as one in the past. For
                // example, now at 3.6 days past the stored midnight gives -3.6, which rounds to
                // -4, so ndiff is 4 and the result is "Demo, 11 Days Left".
                int ndiff = Math.Abs(DateDiff(dt.Date, DateTime.Now));
                // An ndiff of 15 still gives "Demo, 0 Days Left". The 999 error value from
                // DateDiff always counts as expired.
                if (ndiff > 15)
                {
                    return "Demo Expired";
                }
                else
                {
                    return "Demo, " + Convert.ToString(15 - ndiff) + " Days Left";
                }
            }

        }

        public static int DateDiff(DateTime DT1, DateTime DT2)
        {
            try
            {
                TimeSpan ts = new TimeSpan(DT1.Ticks - DT2.Ticks);
                // Convert.ToInt32 rounds TotalDays to the nearest whole day rather than truncating
                // it.
                return Convert.ToInt32(ts.TotalDays);
            }
            catch
            {
                return 999;
            }
        }

        public static DateTime CheckDateFile(ref string treg)
        {
            FileStream fhnd;
            BinaryReader bfile;
            BinaryWriter dfile;
            DateTime dt = DateTime.Now;
            string tstr;
            Int16 onef = 1;
            try
            {
                // Any failure to open, read or parse the date falls into the catch block, which
                // rebuilds the file.
                fhnd = new FileStream("\\windows\\" + Game.regname, FileMode.Open);
                bfile = new BinaryReader(fhnd);
                bfile.BaseStream.Seek(0, SeekOrigin.Begin);
                tstr = bfile.ReadString().TrimEnd();
                treg = bfile.ReadString().TrimEnd();
                bfile.Close();
                fhnd.Close();
                dt = Convert.ToDateTime(tstr);
            }
            catch
            {
                // FileMode.Create truncates any damaged file. An exception inside this catch block
                // is not caught and reaches the caller.
                fhnd = new FileStream("\\windows\\" + Game.regname, FileMode.Create);
                bfile = new BinaryReader(fhnd);
                dfile = new BinaryWriter(fhnd);
                // Each string is written with a one-byte length prefix. The date padded to 30
                // characters takes 31 bytes when each character is one byte, so the key begins at
                // offset 31, which is where WriteReg seeks.
                tstr = dt.Date.ToString();
                dfile.BaseStream.Seek(0, SeekOrigin.End);
                dfile.Write(tstr.PadRight(30, ' '));
                tstr = "";
                dfile.Write(tstr.PadRight(20, ' '));
                dfile.Write(onef);
                // Reading back through the same stream leaves dt and treg as they were written,
                // with treg empty after TrimEnd.
                bfile.BaseStream.Seek(0, SeekOrigin.Begin);
                tstr = bfile.ReadString().TrimEnd();
                dt = Convert.ToDateTime(tstr);
                treg = bfile.ReadString().TrimEnd();
                dfile.Flush();
                bfile.Close();
                dfile.Close();
                fhnd.Close();
            }
            return dt;
        }

        public static bool CheckReg(string key)
        {
            bool b;
            try
            {
                // Any exception from the registration check counts as unregistered.
                b = InTheHand.Registration.Check(Game.rpn, key);
            }
            catch
            {
                return false;
            }
            return b;
        }

        public static void WriteReg(string treg)
        {
            try
            {
                FileStream fhnd = new FileStream("\\windows\\" + Game.regname, FileMode.Open);
                BinaryWriter bfile = new BinaryWriter(fhnd);
                // The key padded to 20 single-byte characters takes 21 bytes and replaces the slot
                // written by CheckDateFile. Errors, such as a missing file, are silently ignored.
                bfile.BaseStream.Seek(31, SeekOrigin.Begin);
                bfile.Write(treg.PadRight(20, ' '));
                bfile.Close();
                fhnd.Close();
            }
            catch
            {
            }
        }

    }
}
