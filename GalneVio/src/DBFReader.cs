using System;
using System.Runtime.InteropServices;
using System.IO;
using System.Text;
using System.Collections.Generic;
using System.Globalization;

namespace GalneVio
{
    /// <summary>
    /// Class used for reading the database file (dBase, DBF) used for accompanying
    /// a corresponding shapefile.
    /// </summary>
    /// <exception cref="System.ArgumentOutOfRangeException">index is less than 0 -or- index is equal to or greater than <see cref="Count"/></exception>
    /// <exception cref="System.ArgumentException">field not found by ordinal</exception>
    /// <exception cref="System.IndexOutOfRangeException">field not found by name</exception>
    /// <exception cref="System.IO.FileNotFoundException">If the DBF file was not found.</exception>
    public class DBFReader
    {
        /// <summary>Managed stream to the dBase file.</summary>
        private BinaryReader reader;
        /// <summary>Contains the infomation read off header of the dBase file.</summary>
        private DbfHeader header;
        /// <summary>A list of fields in the dBase file.</summary>
        private List<DbfFieldDescriptor> fields = new List<DbfFieldDescriptor>();
        /// <summary>A list of values for each record.</summary>
        private object[] values;
        /// <summary>The current record no.</summary>
        private int recordIndex = -1;

        /// <summary>
        /// Initializes a new instance of the <see cref="DBFReader"/> class using a specified DBF source file.
        /// </summary>
        /// <param name="dbfFile">DBF source file that the data should be read from.</param>
        public DBFReader(string dbfFile)
        {
            // The reader owns the file stream until Close is called.
            this.reader = new BinaryReader(File.OpenRead(dbfFile));
            // Pack = 1 keeps the struct at its on-disk size of 32 bytes
            // (1+1+1+1+4+2+2+2+1+1+4+8+1+1+2). Fields are read in the machine's byte order, which
            // matches the file's least-significant-first order on little-endian hardware.
            byte[] buffer = this.reader.ReadBytes(Marshal.SizeOf(typeof(DbfHeader)));
            // The buffer is pinned so its address stays fixed while the bytes are copied into the
            // struct, and the handle is freed right after.
            GCHandle handle = GCHandle.Alloc(buffer, GCHandleType.Pinned);
            this.header = (DbfHeader)Marshal.PtrToStructure(handle.AddrOfPinnedObject(), typeof(DbfHeader));
            handle.Free();

            // 32-byte field descriptors follow the header until the byte 13 (0x0D) that ends the
            // descriptor array.
            while (13 != this.reader.PeekChar())
            {
                buffer = this.reader.ReadBytes(Marshal.SizeOf(typeof(DbfFieldDescriptor)));
                handle = GCHandle.Alloc(buffer, GCHandleType.Pinned);
                this.fields.Add((DbfFieldDescriptor)Marshal.PtrToStructure(
                    handle.AddrOfPinnedObject(), typeof(DbfFieldDescriptor)));
                handle.Free();
            }

            ((FileStream)this.reader.BaseStream).Seek(this.header.headerLength, SeekOrigin.Begin);

            // Records begin at headerLength, past the terminator and any padding, which is why the
            // stream was positioned there. There is one value slot per field, reused for every
            // record.
            this.values = new object[this.fields.Count];
        }

        /// <summary>
        /// Moves to the next record in the collection and returns <code>true</code> if the 
        /// end of stream was not yet reached; else, <code>false</code>
        /// </summary>
        /// <returns>True if there is a valid next record, else false when EOS reached.</returns>
        public bool MoveNext()
        {
            byte[] buffer;
            BinaryReader br = null;
            char recordType;
            // Each record starts with a one-byte flag that recordLength includes. '*' marks a
            // deleted record, which is skipped, so one call may pass over several records.
            do
            {
                if (br != null)
                    br.Close();

                this.recordIndex++;

                // recordIndex counts deleted records too, so reading stops after recordCount
                // records in all.
                if (this.recordIndex >= this.header.recordCount)
                    return false;

                buffer = this.reader.ReadBytes(this.header.recordLength);
                br = new BinaryReader(new MemoryStream(buffer));

                // Check if the record has been marked for deletion
                recordType = br.ReadChar();
            } while (recordType == '*');

            // Read the fields of the record
            String tempRead;
            String 年, 月, 日;
            Int64 julianDay, julianTime;

            Int32 index = 0;
            foreach (DbfFieldDescriptor field in this.fields)
            {
                switch (field.fieldType)
                {
                    case 'N':
                        // Numeric fields are space-padded ASCII text of field.length bytes.
                        tempRead = Encoding.ASCII.GetString(br.ReadBytes(field.length));

                        if (tempRead.IndexOf(".") > -1)
                        {
                            Decimal d = 0;
                            // The file always uses '.', so it is swapped for the current culture's
                            // separator before parsing in that culture; "12.50" then parses where
                            // the separator is ','. A failed parse leaves 0.
                            tempRead = tempRead.Replace(".",
                                CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator);
                            Boolean success = Decimal.TryParse(tempRead, out d);
                            this.values[index] = d;
                        }
                        else
                        {
                            Int32 i = 0;
                            // Values without '.' become Int32; blank text, or text too large for
                            // Int32, becomes 0.
                            Int32.TryParse(tempRead, out i);
                            this.values[index] = i;
                        }
                        break;
                    case 'C':
                        // Padding spaces are trimmed from both ends.
                        tempRead = Encoding.ASCII.GetString(br.ReadBytes(field.length)).Trim();
                        this.values[index] = tempRead;
                        break;
                    case 'D':
                        // Dates are 8 ASCII digits in YYYYMMDD order.
                        年 = Encoding.ASCII.GetString(br.ReadBytes(4));
                        月 = Encoding.ASCII.GetString(br.ReadBytes(2));
                        日 = Encoding.ASCII.GetString(br.ReadBytes(2));
                        // The value stays DBNull for blanks, non-digits, years up to 1900, or an
                        // impossible date such as month 13, which throws inside the try.
                        this.values[index] = DBNull.Value;
                        try
                        {
                            if (IsNumber(年) && IsNumber(月) && IsNumber(日))
                            {
                                if (int.Parse(年) > 1900)
                                    this.values[index] = new DateTime(int.Parse(年), int.Parse(月), int.Parse(日));
                            }
                        }
                        catch { }
                        break;
                    case 'T':
                        // Two Int32 values: the Julian day number, then milliseconds since
                        // midnight.
                        julianDay = br.ReadInt32();
                        // One millisecond is 10,000 ticks, so 3,600,000 ms adds one hour.
                        julianTime = br.ReadInt32() * 10000L;
                        this.values[index] = JulianDayToDateTime(julianDay).AddTicks(julianTime);
                        break;
                    case 'L':
                        // The bytes 'Y', 'y', 'T' and 't' yield true; every other byte yields false.
                        byte logical = br.ReadByte();
                        if (logical == (byte)'Y' || logical == (byte)'y' || logical == (byte)'T' || logical == (byte)'t')
                            this.values[index] = true;
                        else
                            this.values[index] = false;
                        break;
                    case 'F':
                        tempRead = Encoding.ASCII.GetString(br.ReadBytes(field.length));
                        // Anything other than an optional leading '-', digits, spaces and at most
                        // one '.' is stored as 0.
                        String unsigned = tempRead.Trim();
                        if (unsigned.StartsWith("-"))
                            unsigned = unsigned.Substring(1);
                        if (IsNumber(unsigned) && !unsigned.StartsWith(" "))
                        {
                            tempRead = tempRead.Replace(".",
                                CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator);
                            this.values[index] = Double.Parse(tempRead);
                        }
                        else
                        {
                            this.values[index] = 0.0f;
                        }
                        break;
                    default:
                        // Types not decoded here are skipped so later fields keep their offsets.
                        br.ReadBytes(field.length);
                        this.values[index] = DBNull.Value;
                        break;
                }
                // index follows the order of fields, so values line up with GetValue(int).
                index++;
            }

            br.Close();
            return true;
        }

        /// <summary>
        /// Moves the pointer to the specified zero-based record number in the collection.
        /// </summary>
        /// <param name="number">Zero-based number of the record to get.</param>
        public void MoveTo(Int32 number)
        {
            // Records have a fixed length: with headerLength 97 and recordLength 20, record 3
            // starts at 97 + 60 = 157.
            Int32 temp = this.header.headerLength + (this.header.recordLength * number);
            ((FileStream)this.reader.BaseStream).Seek(temp, SeekOrigin.Begin);
            // MoveNext increments first, so this makes it land on number; if that record is
            // deleted, MoveNext moves on to the next live one.
            this.recordIndex = number - 1;
            this.MoveNext();
        }

        /// <summary>
        /// Returns the value of the field with the specified index in the current record.
        /// </summary>
        /// <param name="index">Index of the field in the collection.</param>
        /// <returns><see cref="Object"/></returns>
        /// <exception cref="T:System.IndexOutOfRangeException">If index is greater or less than the number of items in the collection of fields.</exception>
        public object GetValue(int index)
        {
            return values[index];
        }

        /// <summary>
        /// Returns the value of the field with the specified field name in the current record.
        /// </summary>
        /// <param name="fieldName">Name of column/header of the field.</param>
        /// <returns><see cref="Object"/></returns>
        /// <exception cref="T:System.IndexOutOfRangeException">If fieldName was not found as a column.</exception>
        /// <remarks>The column/header name's value is case-sensitive.</remarks>
        public object GetValue(String fieldName)
        {
            // GetFieldIndex returns -1 for an unknown name, which makes this index throw
            // IndexOutOfRangeException.
            return this.values[this.GetFieldIndex(fieldName)];
        }

        /// <summary>
        /// Returns the values of the current record by field name.
        /// </summary>
        public Dictionary<String, object> GetRecord()
        {
            var record = new Dictionary<String, object>();
            for (int i = 0; i < this.fields.Count; i++)
                record[this.fields[i].name] = this.values[i];
            return record;
        }

        /// <summary>
        /// Returns the zero-based zero-based index of the specified field name.
        /// </summary>
        /// <param name="fieldName">Name of the column/header whose index should be retrieved.</param>
        /// <returns><see cref="Int32"/>The zero-based index of the column/header if it was found,
        /// else -1 if not.</returns>
        public Int32 GetFieldIndex(String fieldName)
        {
            // Names are compared exactly, as marshalled from the 11-byte descriptor up to its
            // first zero byte.
            return this.fields.FindIndex((f) => (f.name == fieldName));
        }

        /// <summary>
        /// Closes the associated database file.  Frees the stream and memory.
        /// </summary>
        public void Close()
        {
            // This also closes the file stream.
            this.reader.Close();
        }

        #region Closures

        #region Helpers
        /// <summary>
        /// Determines whether the specified string representation is a number or not.
        /// </summary>
        /// <param name="numberString">String representation of a number.</param>
        /// <returns>
        /// 	<c>true</c> if this instance is number the specified numberString; otherwise, <c>false</c>.
        /// </returns>
        public static Boolean IsNumber(String numberString)
        {
            Char[] numbers = numberString.ToCharArray();
            Int32 d = 0;
            Int32 dot = 0;
            Int32 s = 0;
            foreach (var num in numbers)
            {
                // Spaces are allowed because numeric fields are space-padded.
                if (!((num >= '0' && num <= '9') || num == '.' || num == ' '))
                    return false;

                if (num >= '0' && num <= '9')
                    d++;
                else if (num == '.')
                    dot++;
                else
                    s++;
            }

            // Requires at least one digit and at most one '.': "12.5" and " 7" pass, while "" and
            // "1.2.3" fail.
            return d > 0 && dot < 2;
        }

        #endregion

        /// <summary>
        /// Converts a Julian day number to a date.
        /// </summary>
        /// <param name="julianDay"></param>
        /// <returns></returns>
        private static DateTime JulianDayToDateTime(Int64 julianDay)
        {
            // Converts a Julian day number to a Gregorian date using integer arithmetic carried
            // out in doubles; for example, 2451545 gives 2000-01-01.
            Double q = julianDay + 68569;
            Double z = Math.Floor((4 * q) / 146097);
            Double r = q - Math.Floor((146097 * z + 3d) / 4d);
            Double s = Math.Floor(4000 * (r + 1) / 1461001);
            Double t = r - Math.Floor(1461 * s / 4) + 31;
            Double u = Math.Floor(80 * t / 2447);
            Double v = t - Math.Floor(2447 * u / 80);
            Double w = Math.Floor(u / 11);
            Double x = u + 2 - 12 * w;
            Double y = 100 * (z - 49) + s + w;

            // Time of day is not part of the result; the caller adds it as ticks.
            return new DateTime(Convert.ToInt32(y), Convert.ToInt32(x), Convert.ToInt32(v));
        }
        #endregion

        #region Structs

        #region dBase Structs
        /// <summary>
        /// Represents a dBase database file header.
        /// </summary>
        /// <remarks>See <see href="http://en.wikipedia.org/wiki/Dbf#]Database_File_Header">Database File Header, Wikipedia</see>.</remarks>
        [StructLayout(LayoutKind.Sequential, Pack = 1)]
        private struct DbfHeader
        {
            /// <summary>
            /// File type flag.
            /// </summary>
            public byte version;
            /// <summary>
            /// Date of last update; in YYMMDD format.
            /// </summary>
            public byte lastUpdateYear;
            /// <summary>
            /// Date of last update; in YYMMDD format.
            /// </summary>
            public byte lastUpdateMonth;
            /// <summary>
            /// Date of last update; in YYMMDD format.
            /// </summary>
            public byte lastUpdateDay;
            /// <summary>
            /// Number of records in file. (Least significant byte first.)
            /// </summary>
            public Int32 recordCount;
            /// <summary>
            /// Number of bytes in header. (Least significant byte first.)
            /// </summary>
            public Int16 headerLength;
            /// <summary>
            /// Number of bytes in record. (Least significant byte first.)
            /// </summary>
            public Int16 recordLength;
            /// <summary>
            /// Reserved; fill with 0.
            /// </summary>
            public Int16 reserved1;
            /// <summary>
            /// Flag indicating incomplete transaction.
            /// </summary>
            public byte incompleteTxFlag;
            /// <summary>
            /// Encryption flag.
            /// </summary>
            public byte encryptionFlag;
            /// <summary>
            /// Free record thread (reserved for LAN only).
            /// </summary>
            public Int32 freeRecordThread;
            /// <summary>
            /// Reserved for multi-user dBASE (dBASE III+).
            /// </summary>
            public Int64 reserved2;
            /// <summary>
            /// MDX flag (dBASE IV).
            /// </summary>
            public byte mdxFlag;
            /// <summary>
            /// Language driver ID (dBASE IV).
            /// </summary>
            public byte languageDriver;
            /// <summary>
            /// Reserved (dBASE IV).
            /// </summary>
            public Int16 reserved3;
        }

        /// <summary>
        /// Represents a dBase database file field descriptors (End of the Database File Header).
        /// </summary>
        /// <remarks>See <see href="http://en.wikipedia.org/wiki/Dbf#]Database_File_Header">Database File Header, Wikipedia</see>.</remarks>
        [StructLayout(LayoutKind.Sequential, Pack = 1)]
        private struct DbfFieldDescriptor
        {
            /// <summary>
            /// Field name (in ASCII, padded with zero bytes).
            /// </summary>
            [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 11)]
            public string name;

            /// <summary>
            /// Field type (in ASCII).
            /// </summary>
            public char fieldType;

            /// <summary>
            /// Field data address; offset from the start of the record. ([Deprecated]).
            /// </summary>
            public Int32 dataAddress;

            /// <summary>
            /// Field length (in binary).
            /// </summary>
            public byte length;

            /// <summary>
            /// Field decimal count (in binary).
            /// </summary>
            public byte decimalCount;

            /// <summary>
            /// Reserved for multi-user dBASE (dBASE III+).
            /// </summary>
            public short reserved1;
            
            /// <summary>
            /// Work area ID (dBASE IV).
            /// </summary>
            public byte workAreaId;

            /// <summary>
            /// Reserved for multi-user dBASE (dBASE III+).
            /// </summary>
            public short reserved2;

            /// <summary>
            /// SET FIELDS flag (dBASE IV).
            /// </summary>
            public byte setFieldsFlag;
            
            /// <summary>
            /// Reserved (dBASE IV).
            /// </summary>
            [MarshalAs(UnmanagedType.ByValArray, SizeConst = 7)]
            public Byte[] reserved3;
            
            /// <summary>
            /// Index field flag: 00h or 01h (dBASE IV).
            /// </summary>
            public byte indexFieldFlag;
        }
        #endregion
        #endregion
    }
}
