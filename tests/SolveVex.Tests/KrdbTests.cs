/*
 * Exercises KRDB, a file of fixed-length records. Fields are declared before OpenDatabase, values
 * are set in a current-record buffer, and that buffer is written or added at 1-based record
 * numbers and later read back into the same buffer. The tests check the bytes on disk, reuse of
 * deleted slots, reserved slots before record one, numbers stored in text fields, and reads that
 * fall outside the file. Each test works on a fresh temporary file and deletes it at the end.
 */
using System.IO;
using SolveVex;
using Xunit;

public class KrdbTests
{
    /// <summary>
    /// Declares the fields in the order every test relies on: field 0 is 10-character text, field 1
    /// an integer and field 2 a single. Any reserved offset is set before opening, and OpenDatabase
    /// returns 1 on success.
    /// </summary>
    static KRDB Open(string path, FileMode mode, int offsetRecords = 0)
    {
        KRDB db = new KRDB();
        db.AddStringField(10);
        db.AddIntegerField();
        db.AddSingleField();
        if (offsetRecords > 0) db.SetDBOffsettoRecordLen(offsetRecords);
        Assert.Equal(1, db.OpenDatabase(path, mode));
        return db;
    }

    static void Write(KRDB db, int record, string text, int number, float single)
    {
        db.SetStrField(0, text);
        db.SetIntField(1, number);
        db.SetSngField(2, single);
        db.WriteCurrentRecord(record);
    }

    [Fact]
    public void RecordsHaveAStatusByteAndFixedFields()
    {
        string path = Path.GetTempFileName();
        KRDB db = Open(path, FileMode.Create);
        Write(db, 1, "abc", 7, 1.5f);
        Write(db, 2, "hello", -1, 0f);
        db.CloseDatabase();

        byte[] bytes = File.ReadAllBytes(path);
        // 1 status byte + 11 for the string (length byte and 10 characters, padded) + 4 + 4.
        Assert.Equal(40, bytes.Length);
        // The status byte is 1 for a live record. The byte after it is 10, the field's width, not
        // the length 3 of "abc".
        Assert.Equal(new byte[] { 1, 10, (byte)'a', (byte)'b', (byte)'c' }, new[] { bytes[0], bytes[1], bytes[2], bytes[3], bytes[4] });
        // The integer starts at byte 12, that is 1 status byte plus 11 string bytes, and the
        // single follows at byte 16.
        Assert.Equal(7, System.BitConverter.ToInt32(bytes, 12));
        Assert.Equal(1.5f, System.BitConverter.ToSingle(bytes, 16));

        // Reopening with FileMode.Open and the same field layout finds both 20-byte records.
        db = Open(path, FileMode.Open);
        Assert.Equal(2, db.RecordCount());
        Assert.Equal(1, db.ReadRecord(2));
        Assert.Equal("hello", db.StrField(0));
        Assert.Equal(-1, db.IntField(1));
        db.CloseDatabase();
        File.Delete(path);
    }

    [Fact]
    public void AddReusesTheFirstDeletedSlotAndAddToEndDoesNot()
    {
        string path = Path.GetTempFileName();
        KRDB db = Open(path, FileMode.Create);
        for (int i = 1; i <= 3; i++) Write(db, i, "r" + i, i, i);
        // Deleting sets the status byte to 0; reading that slot then returns 0 and leaves the text
        // field empty.
        db.DeleteRecord(2);
        Assert.Equal(0, db.GetRecordStatus(2));
        Assert.Equal(0, db.ReadRecord(2));
        Assert.Equal("", db.StrField(0));

        db.SetStrField(0, "new");
        // AddCurrentRecord fills the first deleted slot, record 2, so the count stays at 3.
        Assert.Equal(2, db.AddCurrentRecord());
        Assert.Equal(3, db.RecordCount());
        // AddCurrentRecordToEnd appends even when a slot is free. Once no deleted slot is left,
        // AddCurrentRecord also appends, here as record 5.
        db.AddCurrentRecordToEnd();
        Assert.Equal(4, db.RecordCount());
        Assert.Equal(5, db.AddCurrentRecord());
        db.ReadRecord(2);
        Assert.Equal("new", db.StrField(0));
        db.CloseDatabase();
        File.Delete(path);
    }

    [Fact]
    public void OffsetRecordsSitBeforeRecordOne()
    {
        string path = Path.GetTempFileName();
        // Two reserved slots of 20 bytes each come before record 1 in the file.
        KRDB db = Open(path, FileMode.Create, 2);
        Write(db, 1, "first", 1, 0);
        db.SetStrField(0, "header");
        // Writes into the first reserved slot, which RecordCount leaves out.
        db.OffsetWriteCurrentRecord(1);
        Assert.Equal(1, db.RecordCount());
        db.CloseDatabase();

        // Two reserved slots plus one record give 3 × 20 = 60 bytes.
        Assert.Equal(60, new FileInfo(path).Length);
        db = Open(path, FileMode.Open, 2);
        db.OffsetReadRecord(1);
        Assert.Equal("header", db.StrField(0));
        db.ReadRecord(1);
        Assert.Equal("first", db.StrField(0));
        db.CloseDatabase();

        // Added to a new file, a record still goes after the reserved slots.
        db = Open(path, FileMode.Create, 2);
        db.SetStrField(0, "added");
        Assert.Equal(1, db.AddCurrentRecord());
        // FileMode.Create truncated the file, yet the length is 60 again: 40 bytes for the
        // reserved slots and 20 for record 1.
        Assert.Equal(60, new FileInfo(path).Length);
        db.CloseDatabase();
        db = Open(path, FileMode.Create, 2);
        db.SetStrField(0, "appended");
        // On a truncated file the appended record also becomes record 1, after the reserved slots.
        db.AddCurrentRecordToEnd();
        db.ReadRecord(1);
        Assert.Equal("appended", db.StrField(0));
        db.CloseDatabase();
        File.Delete(path);
    }

    [Fact]
    public void NumbersInATextFieldAreCutToItAndReadBack()
    {
        string path = Path.GetTempFileName();
        // A 4-character text field and an integer give 1 + 5 + 4 = 10 bytes per record.
        KRDB db = new KRDB();
        db.AddStringField(4);
        db.AddIntegerField();
        Assert.Equal(1, db.OpenDatabase(path, FileMode.Create));
        // A single set into a text field is stored as text and reads back as 1.25.
        db.SetSngField(0, 1.25f);
        Assert.Equal(1.25f, db.SngField(0));
        // 1.23456 keeps only its first four characters, "1.23".
        db.SetSngField(0, 1.23456f);
        db.SetIntField(1, 7);
        db.WriteCurrentRecord(1);
        // 123456 in the 4-character field keeps only "1234".
        db.SetIntField(0, 123456);
        db.SetIntField(1, 8);
        db.WriteCurrentRecord(2);
        Assert.Equal(20, new FileInfo(path).Length);
        db.ReadRecord(1);
        Assert.Equal("1.23", db.StrField(0));
        Assert.Equal(7, db.IntField(1));
        db.ReadRecord(2);
        Assert.Equal("1234", db.StrField(0));
        Assert.Equal(8, db.IntField(1));
        db.CloseDatabase();
        File.Delete(path);
    }

    [Fact]
    public void ReadingPastTheEndClearsTheFieldsAndReturnsZero()
    {
        string path = Path.GetTempFileName();
        KRDB db = Open(path, FileMode.Create);
        Write(db, 1, "only", 5, 2f);
        db.ReadRecord(1);
        // Record 4 lies past the single written record, so the read returns 0 and clears every
        // field.
        Assert.Equal(0, db.ReadRecord(4));
        Assert.Equal("", db.StrField(0));
        Assert.Equal(0, db.IntField(1));
        Assert.Equal(0f, db.SngField(2));
        // Record numbers start at 1, so record 0 is refused too.
        Assert.Equal(0, db.ReadRecord(0));
        db.CloseDatabase();
        // This path treats the temporary file as a folder, so opening fails and returns 0.
        Assert.Equal(0, new KRDB().OpenDatabase(Path.Combine(path, "missing"), FileMode.Open));
        File.Delete(path);
    }
}
