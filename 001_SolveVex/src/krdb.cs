/*
 * Stores fixed-length records in a binary file, with one field layout defined in memory and one
 * current record buffered between reads and writes. The Add...Field calls build the layout and
 * must all come before any record is read or written, because every offset comes from the running
 * RecordLen. Record n starts at RecordLen × (n − 1) + DBOffset with a status byte, 1 for live and
 * 0 for deleted, followed by each field in definition order. Callers fill the buffer through the
 * setters and save it with WriteCurrentRecord or AddCurrentRecord. Or they load it with ReadRecord
 * and read it back through the typed getters.
 */
namespace SolveVex
{
    using System;
    using System.IO;
    
    public class KRDB
    {
        public string FileName;
        public FileStream KRDBFileStream;
        public BinaryReader RecordRead;
        public BinaryWriter RecordWrite;
        /// <summary>
        /// Bytes ahead of record 1, set by SetDBOffsettoRecordLen; every record seek adds it.
        /// </summary>
        public int DBOffset;

        //----------database functions-------

        //---field parameters----------
        private int RecordDeleted;
        /// <summary>
        /// Per-field layout, indexed in definition order. FieldType holds 1 for string, 2 for
        /// integer and 3 for single. FieldLens is the stored length, and FieldAdd is the extra
        /// prefix bytes counted in a long string's length. With arrays of 25, a 26th field throws
        /// IndexOutOfRangeException.
        /// </summary>
        private int[] FieldLens = new int[25];
        private int[] FieldType = new int[25];
        private int[] FieldPos = new int[25];
        private int[] FieldAdd = new int[25];
        /// <summary>
        /// Number of fields defined so far, which is also the index the next field takes.
        /// </summary>
        private int FieldIndex = 0;
        /// <summary>
        /// FieldOffset and RecordLen start at 1 to leave room for the status byte that begins every
        /// record.
        /// </summary>
        private int FieldOffset = 1;
        /// <summary>
        /// The current record. Each field uses only the array that matches its type, at its own
        /// index.
        /// </summary>
        private string[] CurRecordStrings = new string[25];
        private int[] CurRecordIntegers = new int[25];
        private float[] CurRecordSingles = new float[25];
        private int RecordLen = 1;
        //---------------------

        public void AddStringField(int tLen)
        {
			
            // BinaryWriter writes a string with a 7-bit-encoded length prefix: one byte for
            // lengths up to 127, two from 128 to 16383. So the slot is tLen plus the prefix. For a
            // long field, FieldLens holds tLen + 2 and FieldAdd holds 2, so FieldLens − FieldAdd
            // is still the character capacity. Example: AddStringField(20) then AddIntegerField()
            // on a new layout gives a RecordLen of 1 + 21 + 4 = 26.
            FieldType[FieldIndex] = 1;
            FieldPos[FieldIndex] = FieldOffset;
            if (tLen > 127)
            {
                FieldAdd[FieldIndex] = 2;
                FieldLens[FieldIndex] = tLen + 2;
                FieldOffset = FieldOffset + tLen + 2;
                FieldIndex += 1;
                RecordLen = RecordLen + tLen + 2;
            }
            else
            {
                FieldAdd[FieldIndex] = 0;
                FieldLens[FieldIndex] = tLen;
                FieldOffset = FieldOffset + tLen + 1;
                FieldIndex += 1;
                RecordLen = RecordLen + tLen + 1;
            }
        }
        
        public void AddIntegerField()
        {
			
            FieldType[FieldIndex] = 2;
            FieldPos[FieldIndex] = FieldOffset;
            FieldLens[FieldIndex] = 4;
            FieldAdd[FieldIndex] = 0;
            FieldOffset = FieldOffset + 4;
            FieldIndex = FieldIndex + 1;
            RecordLen = RecordLen + 4;
        }

        /// <summary>
        /// Adds tcount integer fields in a row, each laid out like AddIntegerField; a tcount of
        /// zero or less adds none.
        /// </summary>
        public void AddIntegerField(int tcount)
        {
            int k;

            for (k = 0; k < tcount; k++)
            {
                FieldType[FieldIndex] = 2;
                FieldPos[FieldIndex] = FieldOffset;
                FieldLens[FieldIndex] = 4;
                FieldAdd[FieldIndex] = 0;
                FieldOffset = FieldOffset + 4;
                FieldIndex = FieldIndex + 1;
                RecordLen = RecordLen + 4;
            }
        }

        /// <summary>
        /// A single is stored as a 4-byte float, the same size as an integer field.
        /// </summary>
        public void AddSingleField()
        {
			
            FieldType[FieldIndex] = 3;
            FieldPos[FieldIndex] = FieldOffset;
            FieldLens[FieldIndex] = 4;
            FieldAdd[FieldIndex] = 0;
            FieldOffset = FieldOffset + 4;
            FieldIndex = FieldIndex + 1;
            RecordLen = RecordLen + 4;
        }

        /// <summary>
        /// Adds tcount single fields in a row in the same way; zero or less adds none.
        /// </summary>
        public void AddSingleField(int tcount) 
        {
            int k;

            for (k = 0; k < tcount; k++)
            {
                FieldType[FieldIndex] = 3;
                FieldPos[FieldIndex] = FieldOffset;
                FieldLens[FieldIndex] = 4;
                FieldAdd[FieldIndex] = 0;
                FieldOffset = FieldOffset + 4;
                FieldIndex = FieldIndex + 1;
                RecordLen = RecordLen + 4;
            }
        }

        /// <summary>
        /// Returns 1 on success. Returns 0 if a file is already open or if the FileStream
        /// constructor throws for any reason. The reader and writer wrap the one stream, so they
        /// share its position.
        /// </summary>
        public int OpenDatabase(string fname, FileMode tmode)
        {
            if (FileOpen == 1) return 0;

            try
            {


                KRDBFileStream = new FileStream(fname, tmode);


            }
            catch
            {
                FileOpen = 0;
                return 0;


            }
            RecordRead=new BinaryReader(KRDBFileStream);
            RecordWrite = new BinaryWriter(KRDBFileStream);
            FileName = fname;
            
            FileOpen = 1;
            return 1;

        }

        /// <summary>
        /// 1 while a file is open, 0 otherwise; every method that touches the file checks it first.
        /// </summary>
        public int FileOpen = 0;
        public void CloseDatabase()
        {
			
            if (FileOpen == 0) return;
            // Flushes before the reader and writer close the shared stream. Resetting FileOpen to
            // 0 lets the object open a file again.
            KRDBFileStream.Flush();
            RecordRead.Close();
            RecordWrite.Close();
            KRDBFileStream.Close();
            FileOpen = 0;
        }
        
        /// <summary>
        /// Changes only the current record; nothing reaches the file until a write. A string longer
        /// than the field's capacity is cut: with capacity 5, "abcdefg" becomes "abcde". Numeric
        /// fields parse the text with Convert, which throws FormatException for text that is not a
        /// number.
        /// </summary>
        public void SetField(int Index, string Value)
        {
			
            if (Index > FieldIndex) return;
            switch (FieldType[Index])
            {
                case 1:
                    if (Value.Length > FieldLens[Index] - FieldAdd[Index])
                    {
                        CurRecordStrings[Index] = Value.Substring(0, FieldLens[Index] - FieldAdd[Index]);
                    }
                    else
                    {
                        CurRecordStrings[Index] = Value;
                    }
                    break;
                case 2:
                    CurRecordIntegers[Index] =Convert.ToInt32( Value);
                    break;
                case 3:
                    CurRecordSingles[Index] = Convert.ToSingle(Value);
                    break;
            }
        }

        /// <summary>
        /// An integer going into a string field passes through SetStrField, so the same truncation
        /// applies. Going into a single field, it is converted to float.
        /// </summary>
        public void SetField(int Index, int Value)
        {
			
            if (Index > FieldIndex) return;
            switch (FieldType[Index])
            {
                case 1:
                    SetStrField(Index, Value.ToString());
                    break;
                case 2:
                    CurRecordIntegers[Index] = Value;
                    break;
                case 3:
                    CurRecordSingles[Index] = Convert.ToSingle(Value);
                    break;
                default :
                    break;
            }

        }

        /// <summary>
        /// Convert.ToInt32 rounds a float to the nearest integer, with halves going to even: 2.5
        /// stores 2 and 3.5 stores 4.
        /// </summary>
        public void SetField(int Index, float Value)
        {
			
            if (Index > FieldIndex) return;
            switch (FieldType[Index])
            {
                case 1:
                    SetStrField(Index, Value.ToString());
                    break;
                case 2:
                    CurRecordIntegers[Index] = Convert.ToInt32(Value);
                    break;
                case 3:
                    CurRecordSingles[Index] = Value;
                    break;
            }
        }

        /// <summary>
        /// Returns any field as text, formatting numeric fields with ToString under the current
        /// culture.
        /// </summary>
        public string StrField(int Index)
        {
			
            if (Index > FieldIndex) return "";
            switch (FieldType[Index])
            {
                case 1:
                    return CurRecordStrings[Index];
                case 2:
                    return CurRecordIntegers[Index].ToString();
                case 3:
                    return CurRecordSingles[Index].ToString();
                default :
                    return "";
            }

        }

        /// <summary>
        /// Same conversion and truncation as SetField(int, string); the numeric setters call it for
        /// string fields.
        /// </summary>
        public void SetStrField(int Index, string Value)
        {
			
            if (Index > FieldIndex) return;
            switch (FieldType[Index])
            {
                case 1:
                    if (Value.Length > FieldLens[Index] - FieldAdd[Index])
                    {
                        CurRecordStrings[Index] = Value.Substring(0, FieldLens[Index] - FieldAdd[Index]);
                    }
                    else
                    {
                        CurRecordStrings[Index] = Value;
                    }
                    break;
                case 2:
                    CurRecordIntegers[Index] = Convert.ToInt32(Value);
                    break;
                case 3:
                    CurRecordSingles[Index] = Convert.ToSingle(Value);
                    break;
            }
        }

        /// <summary>
        /// A string field is parsed with Convert.ToInt32, so text that is not a whole number throws
        /// FormatException. A single is rounded with halves to even.
        /// </summary>
        public int IntField(int Index)
        {
			
            if (Index > FieldIndex) return Convert.ToInt32("");
            switch (FieldType[Index])
            {
                case 1:
                    return Convert.ToInt32(CurRecordStrings[Index]);
                case 2:
                    return CurRecordIntegers[Index];
                case 3:
                    return Convert.ToInt32(CurRecordSingles[Index]);
                default :
                    return 0;
            }

        }

        public void SetIntField(int Index, int Value)
        {
			
            if (Index > FieldIndex) return;
            switch (FieldType[Index])
            {
                case 1:
                    SetStrField(Index, Value.ToString());
                    break;
                case 2:
                    CurRecordIntegers[Index] = Value;
                    break;
                case 3:
                    CurRecordSingles[Index] = Convert.ToSingle(Value);
                    break;
            }
        }
        
        /// <summary>
        /// Widens an integer field to float and parses a string field with Convert.ToSingle.
        /// </summary>
        public float SngField(int Index)
        {
        
            if (Index > FieldIndex) return Convert.ToSingle("");
            switch (FieldType[Index])
            {
                case 1:
                    return Convert.ToSingle(CurRecordStrings[Index]);
                case 2:
                    return Convert.ToSingle(CurRecordIntegers[Index]);
                case 3:
                    return CurRecordSingles[Index];
                default :
                    return 0;
            }
        }

        public void SetSngField(int Index, float Value)
        {
			
            if (Index > FieldIndex) return;
            switch (FieldType[Index])
            {
                case 1:
                    SetStrField(Index, Value.ToString());
                    break;
                case 2:
                    CurRecordIntegers[Index] = Convert.ToInt32(Value);
                    break;
                case 3:
                    CurRecordSingles[Index] = Value;
                    break;
            }
        }

        //---Record navigation and search functions--------

        public int AddCurrentRecord()
        {
			
            // Scans slots 1 to RecordCount for the first whose status byte is 0 and reuses it, so
            // deleted slots are refilled before the file grows. Returns the record number written,
            // or 0 when no file is open. Each GetRecordStatus call moves the stream, so the
            // writer's position is set only once the slot is chosen.
            int k;
            byte l = 1;

            if (FileOpen == 0) return 0;
            //search to first free space
            int k1 = 0;
            for (k = 1; k <= RecordCount(); k++)
            {
                if (GetRecordStatus(k) == 0)
                {
                    RecordWrite.BaseStream.Seek(RecordLen * k - RecordLen + DBOffset, SeekOrigin.Begin);
                    RecordWrite.Write(l);
                    k1 = k;
                    break;
                }
            }
            // With no free slot the record goes after the last whole one, which is never inside
            // the slots that DBOffset reserves.
            if (k1 == 0)
            {
                k1 = RecordCount() + 1;
                RecordWrite.BaseStream.Seek(RecordLen * k1 - RecordLen + DBOffset, SeekOrigin.Begin);
                RecordWrite.Write(l);
            }

            // Fields follow the status byte in definition order. Strings are padded with NUL to
            // their capacity so every record keeps RecordLen bytes, and a string never set is
            // written as padding alone.
            for (k = 0; k <= FieldIndex - 1; k++)
            {
                switch (FieldType[k])
                {
                    case 1:
                        if (CurRecordStrings[k] == null) CurRecordStrings[k] = "";
                        RecordWrite.Write(CurRecordStrings[k].PadRight(FieldLens[k] - FieldAdd[k], '\0'));
                        break;
                    case 2:
                        RecordWrite.Write(CurRecordIntegers[k]);
                        break;
                    case 3:
                        RecordWrite.Write(CurRecordSingles[k]);
                        break;
                }
            }
            RecordWrite.Flush();
            return k1;

        }


        public void AddCurrentRecordToEnd()
        {
			
            int k;
            byte l = 1;

            if (FileOpen == 0) return;

            // Always appends after the last whole record, never reusing deleted slots, and returns
            // no record number.
            RecordWrite.BaseStream.Seek(RecordLen * RecordCount() + DBOffset, SeekOrigin.Begin);
            RecordWrite.Write(l);
            for (k = 0; k <= FieldIndex - 1; k++)
            {
                switch (FieldType[k])
                {
                    case 1:
                        if (CurRecordStrings[k] == null) CurRecordStrings[k] = "";
                        RecordWrite.Write(CurRecordStrings[k].PadRight(FieldLens[k] - FieldAdd[k], '\0'));
                        break;
                    case 2:
                        RecordWrite.Write(CurRecordIntegers[k]);
                        break;
                    case 3:
                        RecordWrite.Write(CurRecordSingles[k]);
                        break;
                }
            }
            RecordWrite.Flush();
        }

        public void SetDBOffsettoRecordLen(int tRecords)
        {
			
            // Reserves tRecords record-sized slots before record 1, using RecordLen as it stands,
            // so it must follow the last Add...Field call. With a RecordLen of 26, tRecords 2
            // gives a DBOffset of 52.
            DBOffset = RecordLen * tRecords;
        }

        public void OffsetWriteCurrentRecord(int OffsetRecord)
        {
			
            // Zeroing DBOffset for this one call makes OffsetRecord count from the start of the
            // file, so numbers 1 and 2 reach the reserved slots. The offset is then restored.
            int tempoffset = DBOffset;
            DBOffset = 0;
            WriteCurrentRecord(OffsetRecord);
            DBOffset = tempoffset;

        }

        public int OffsetReadRecord(int OffsetRecord)
        {
			
            // Same as OffsetWriteCurrentRecord, passing back ReadRecord's result.
            int tempoffset = DBOffset;
            DBOffset = 0;
            int retval = ReadRecord(OffsetRecord);
            DBOffset = tempoffset;
            return retval;

        }

        public void WriteCurrentRecord(int Record)
        {
			
            // Overwrites the slot for Record and marks it live whatever its status was; a number
            // past the end extends the file. A Record below 1 is ignored.
            int k;
            byte l = 1;

            if (Record < 1) return;
            if (FileOpen == 0) return;

            RecordWrite.BaseStream.Seek(RecordLen * Record - RecordLen + DBOffset, SeekOrigin.Begin);
            RecordWrite.Write(l);
            for (k = 0; k <= FieldIndex - 1; k++)
            {
                switch (FieldType[k])
                {
                    case 1:
                        if (CurRecordStrings[k] == null) CurRecordStrings[k] = "";
                        RecordWrite.Write(CurRecordStrings[k].PadRight(FieldLens[k] - FieldAdd[k], '\0'));
                        break;
                    case 2:
                        RecordWrite.Write(CurRecordIntegers[k]);
                        break;
                    case 3:
                        RecordWrite.Write(CurRecordSingles[k]);
                        break;
                }
            }
            RecordWrite.Flush();
        }

        public int ReadRecord(int Record)
        {
			
            // Returns 1 after loading a live record and 0 otherwise. A slot at or past the end
            // makes ReadByte throw, and a deleted slot has status 0. Both cases clear every
            // buffered field to empty or zero, so no values from an earlier record remain.
            int k;
            byte l;

            if (Record < 1) return 0;
            if (FileOpen == 0) return 0;

            RecordRead.BaseStream.Seek(RecordLen * Record - RecordLen + DBOffset, SeekOrigin.Begin);
            try
            {
                l = RecordRead.ReadByte();
            }
            catch
            {
                for (k = 0; k <= FieldIndex - 1; k++)
                {
                    switch (FieldType[k])
                    {
                        case 1:
                            CurRecordStrings[k] = "";
                            break;
                        case 2:
                            CurRecordIntegers[k] = 0;
                            break;
                        case 3:
                            CurRecordSingles[k] = 0.0f;
                            break;
                    }
                }
                return 0;
            }
            if (l == 0)
            {
                // Set only here for a deleted slot; the end-of-file path leaves it unchanged.
                RecordDeleted = 1;
                for (k = 0; k <= FieldIndex - 1; k++)
                {
                    switch (FieldType[k])
                    {
                        case 1:
                            CurRecordStrings[k] = "";
                            break;
                        case 2:
                            CurRecordIntegers[k] = 0;
                            break;
                        case 3:
                            CurRecordSingles[k] = 0.0f;
                            break;
                    }
                }
                return 0;
            }
            RecordDeleted = 0;
            for (k = 0; k <= FieldIndex - 1; k++)
            {

                switch (FieldType[k])
                {
                    case 1:
                        try
                        {
                            // ReadString reads the length prefix and then the padded text, so
                            // removing the NULs gives back the value that was written.
                            CurRecordStrings[k] = RecordRead.ReadString().Replace("\0", "");
                        }
                        catch
                        {
                            // A field that fails to read falls back to empty, and the loop goes on
                            // with the next field.
                            CurRecordStrings[k] = "";
                        }

                        break;

                    case 2:
                        try
                        {

                            CurRecordIntegers[k] = RecordRead.ReadInt32();
                        }
                        catch
                        {
                            CurRecordIntegers[k] = 0;
                        }
                        break;
                    case 3:
                        try
                        {

                            CurRecordSingles[k] = RecordRead.ReadSingle();

                        }
                        catch
                        {
                            CurRecordSingles[k] = 0.0f;
                        }
                        break;
                }
            }
            return 1;
        }

        /// <summary>
        /// Counts whole records after DBOffset by integer division, so a trailing partial record is
        /// ignored and a file shorter than DBOffset gives 0. Example: length 130, DBOffset 52 and
        /// RecordLen 26 give 3. It leaves the stream at its end, so callers seek before reading or
        /// writing.
        /// </summary>
        public int RecordCount()
        {
			
            if (FileOpen == 0) return 0;

            RecordRead.BaseStream.Seek(0,SeekOrigin.End );
            int k;
            k = (int) ((RecordRead.BaseStream.Position - DBOffset) / RecordLen);
            if (k < 0) k = 0;
            return k;
        }

        /// <summary>
        /// Returns 1 for a live record and 0 for a deleted one, a Record below 1 or a closed file.
        /// Past the end, ReadByte throws, and nothing here catches it.
        /// </summary>
        public int GetRecordStatus(int Record)
        {
			
            if (Record < 1) return 0;
            if (FileOpen == 0) return 0;

            RecordRead.BaseStream.Seek(RecordLen * Record - RecordLen + DBOffset, SeekOrigin.Begin);
            byte l = RecordRead.ReadByte();

            if (l == 0)
            {
                return 0;
            }
            else
            {
                return 1;
            }

        }

        public void DeleteRecord(int tRecord)
        {
			
            byte k = 0;

            if (tRecord < 1) return;
            if (FileOpen == 0) return;

            // The reader and writer wrap the same FileStream, so seeking through the reader places
            // the write. Only the status byte becomes 0; the field bytes stay, and
            // AddCurrentRecord later reuses the slot.
            RecordRead.BaseStream.Seek(RecordLen * tRecord - RecordLen + DBOffset, SeekOrigin.Begin);
            RecordWrite.Write(k);

        }
    
    }
}
