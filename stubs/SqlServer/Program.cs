// Stand-in for Microsoft SQL Server, which can't be had here. It listens on 127.0.0.1, speaks the
// part of the TDS protocol that the programs' System.Data.SqlClient sends (PRELOGIN, LOGIN7 with
// any SQL login, SQL batches, RPC calls of sp_executesql) and hands each statement to SQLite.
// Each database named at login is one SQLite file, <folder>/<database>.db, made on first use.
// Of T-SQL it adds what the project's SQL uses and SQLite lacks: LIKE with [..] classes and
// ESCAPE, DELETE <alias> FROM <table> <alias> JOIN ..., IDENTITY(1,1) in CREATE TABLE.
//
//   dotnet SqlServer.dll <port> <folder>
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading;
using Microsoft.Data.Sqlite;

static class Program
{
    static readonly object Gate = new object();

    static void Main(string[] args)
    {
        int port = int.Parse(args[0]);
        string folder = Path.GetFullPath(args[1]);
        Directory.CreateDirectory(folder);
        var listener = new TcpListener(IPAddress.Loopback, port);
        listener.Start();
        Console.WriteLine($"SQL Server stand-in listening on 127.0.0.1,{port}, databases in {folder}");
        while (true)
        {
            TcpClient client = listener.AcceptTcpClient();
            new Thread(() => new Session(client, folder, Gate).Run()) { IsBackground = true }.Start();
        }
    }
}

enum ColumnType { Int, BigInt, Float, Bit, DateTime, NVarChar }

class Session
{
    const byte PreLogin = 0x12, Login7 = 0x10, SqlBatch = 0x01, Rpc = 0x03, Attention = 0x06, Reply = 0x04;
    const ushort DoneMore = 0x01, DoneError = 0x02, DoneCount = 0x10, DoneAttention = 0x20;
    const ushort CmdSelect = 0xC1, CmdOther = 0xC3;
    static readonly byte[] Collation = { 0x09, 0x04, 0xD0, 0x00, 0x34 }; // SQL_Latin1_General_CP1_CI_AS
    static readonly DateTime Epoch = new DateTime(1900, 1, 1);

    readonly TcpClient _client;
    readonly NetworkStream _stream;
    readonly string _folder;
    readonly object _gate;
    SqliteConnection _db;
    int _packetSize = 4096;

    public Session(TcpClient client, string folder, object gate)
    {
        _client = client;
        _stream = client.GetStream();
        _folder = folder;
        _gate = gate;
    }

    public void Run()
    {
        try
        {
            while (ReadMessage(out byte type, out byte[] data))
            {
                var reply = new Tokens();
                switch (type)
                {
                    case PreLogin: PreLoginReply(reply); break;
                    case Login7: Login(data, reply); break;
                    case SqlBatch: Batch(data, reply); break;
                    case Rpc: Call(data, reply); break;
                    case Attention: reply.Done(0xFD, DoneAttention, 0, 0); break;
                    default: throw new NotSupportedException($"TDS packet type 0x{type:X2}");
                }
                Send(reply.ToArray());
            }
        }
        catch (Exception ex)
        {
            Console.Error.WriteLine($"connection closed: {ex.Message}");
        }
        finally
        {
            _db?.Dispose();
            _client.Close();
        }
    }

    // A message is one or more packets: an 8-byte header (type, status, big-endian length), then data.
    bool ReadMessage(out byte type, out byte[] data)
    {
        var message = new MemoryStream();
        type = 0;
        var header = new byte[8];
        while (true)
        {
            if (!ReadExactly(header)) { data = null; return false; }
            type = header[0];
            var body = new byte[((header[2] << 8) | header[3]) - 8];
            if (!ReadExactly(body)) throw new IOException("connection closed inside a packet");
            message.Write(body, 0, body.Length);
            if ((header[1] & 0x01) != 0) break;
        }
        data = message.ToArray();
        return true;
    }

    bool ReadExactly(byte[] buffer)
    {
        for (int read = 0, n; read < buffer.Length; read += n)
            if ((n = _stream.Read(buffer, read, buffer.Length - read)) == 0) return false;
        return true;
    }

    void Send(byte[] data)
    {
        int chunk = _packetSize - 8;
        byte packetId = 1;
        for (int offset = 0; offset < data.Length || offset == 0; offset += chunk)
        {
            int length = Math.Min(chunk, data.Length - offset);
            bool last = offset + length >= data.Length;
            var packet = new byte[length + 8];
            packet[0] = Reply;
            packet[1] = (byte)(last ? 0x01 : 0x00);
            packet[2] = (byte)((length + 8) >> 8);
            packet[3] = (byte)(length + 8);
            packet[6] = packetId++;
            Array.Copy(data, offset, packet, 8, length);
            _stream.Write(packet, 0, packet.Length);
            if (last) break;
        }
    }

    // VERSION, ENCRYPTION (not supported: nothing is encrypted), INSTOPT, THREADID, MARS (off).
    static void PreLoginReply(Tokens reply)
    {
        byte[][] options = { new byte[] { 11, 0, 0x0C, 0x38, 0, 0 }, new byte[] { 0x02 }, new byte[] { 0 }, new byte[0], new byte[] { 0 } };
        int offset = options.Length * 5 + 1;
        for (int i = 0; i < options.Length; i++)
        {
            reply.Byte((byte)i);
            reply.BigEndian((ushort)offset);
            reply.BigEndian((ushort)options[i].Length);
            offset += options[i].Length;
        }
        reply.Byte(0xFF);
        foreach (byte[] option in options) reply.Bytes(option);
    }

    void Login(byte[] data, Tokens reply)
    {
        _packetSize = Math.Min(BitConverter.ToInt32(data, 8), 32767);
        string database = Text(data, 68);
        if (database.Length == 0) database = "master";
        _db = new SqliteConnection(new SqliteConnectionStringBuilder { DataSource = Path.Combine(_folder, database + ".db") }.ToString());
        _db.Open();
        _db.CreateFunction<string, string, bool?>("like", (pattern, value) => Like.Match(pattern, value, null), true);
        _db.CreateFunction<string, string, string, bool?>("like", (pattern, value, escape) => Like.Match(pattern, value, escape), true);

        reply.EnvChange(1, Tokens.BVarChar(database));
        reply.EnvChange(7, new byte[] { 5 }.Concat(Collation).ToArray());
        reply.EnvChange(4, Tokens.BVarChar(_packetSize.ToString(CultureInfo.InvariantCulture)));
        var ack = new Tokens();
        ack.Byte(1);
        ack.Bytes(data.Skip(4).Take(4).Reverse().ToArray()); // the client's TDS version, big-endian
        ack.Bytes(Tokens.BVarChar("SQL Server stand-in"));
        ack.Bytes(new byte[] { 11, 0, 0x0C, 0x38 });
        reply.Token(0xAD, ack.ToArray());
        reply.Done(0xFD, 0, 0, 0);
    }

    // LOGIN7 names a string by its offset and length in characters at a fixed place.
    static string Text(byte[] data, int at) =>
        Encoding.Unicode.GetString(data, BitConverter.ToUInt16(data, at), BitConverter.ToUInt16(data, at + 2) * 2);

    static int SkipHeaders(byte[] data) => BitConverter.ToInt32(data, 0);

    void Batch(byte[] data, Tokens reply)
    {
        int start = SkipHeaders(data);
        Execute(Encoding.Unicode.GetString(data, start, data.Length - start), new List<SqliteParameter>(), reply, false);
    }

    // sp_executesql: @stmt, @params (the declarations, not needed here), then the values.
    void Call(byte[] data, Tokens reply)
    {
        int start = SkipHeaders(data);
        var reader = new BinaryReader(new MemoryStream(data, start, data.Length - start));
        ushort nameLength = reader.ReadUInt16();
        string procedure = nameLength == 0xFFFF ? (reader.ReadUInt16() == 10 ? "sp_executesql" : "?")
                                                : Encoding.Unicode.GetString(reader.ReadBytes(nameLength * 2));
        reader.ReadUInt16();
        var parameters = new List<SqliteParameter>();
        while (reader.BaseStream.Position < reader.BaseStream.Length)
        {
            string name = Encoding.Unicode.GetString(reader.ReadBytes(reader.ReadByte() * 2));
            reader.ReadByte();
            parameters.Add(new SqliteParameter(name, Value(reader) ?? DBNull.Value));
        }
        if (!string.Equals(procedure, "sp_executesql", StringComparison.OrdinalIgnoreCase) || parameters.Count == 0)
        {
            reply.Error(2812, $"Could not find stored procedure '{procedure}'.");
            reply.Done(0xFE, DoneError, 0, 0);
            return;
        }
        Execute((string)parameters[0].Value, parameters.Skip(2).ToList(), reply, true);
    }

    // TYPE_INFO and value of an RPC parameter, as SqlClient sends String, Int32, Int64, Boolean,
    // Double, DateTime and null.
    static object Value(BinaryReader reader)
    {
        byte type = reader.ReadByte();
        switch (type)
        {
            case 0x1F: return null;
            case 0x26: // INTN
            case 0x68: // BITN
            case 0x6D: // FLTN
            case 0x6F: // DATETIMN
                reader.ReadByte();
                int length = reader.ReadByte();
                if (length == 0) return null;
                switch (type)
                {
                    case 0x68: return reader.ReadByte() != 0;
                    case 0x6D: return length == 4 ? reader.ReadSingle() : reader.ReadDouble();
                    case 0x6F:
                        if (length == 4) return Epoch.AddDays(reader.ReadUInt16()).AddMinutes(reader.ReadUInt16());
                        return Epoch.AddDays(reader.ReadInt32()).AddMilliseconds(Math.Round(reader.ReadUInt32() * 10 / 3.0));
                    default: return length == 1 ? reader.ReadByte() : length == 2 ? reader.ReadInt16() : length == 4 ? (object)reader.ReadInt32() : reader.ReadInt64();
                }
            case 0xE7: // NVARCHAR
            case 0xEF: // NCHAR
            case 0xA7: // VARCHAR
            case 0xAF: // CHAR
                ushort max = reader.ReadUInt16();
                reader.ReadBytes(5);
                Encoding encoding = type >= 0xE7 ? Encoding.Unicode : Encoding.Latin1;
                if (max != 0xFFFF)
                {
                    ushort size = reader.ReadUInt16();
                    return size == 0xFFFF ? null : encoding.GetString(reader.ReadBytes(size));
                }
                if (reader.ReadUInt64() == ulong.MaxValue) return null; // PLP: chunks up to a zero length
                var text = new MemoryStream();
                for (uint chunk; (chunk = reader.ReadUInt32()) > 0;) text.Write(reader.ReadBytes((int)chunk));
                return encoding.GetString(text.ToArray());
            default:
                throw new NotSupportedException($"parameter type 0x{type:X2}");
        }
    }

    void Execute(string sql, List<SqliteParameter> parameters, Tokens reply, bool inProcedure)
    {
        byte done = inProcedure ? (byte)0xFF : (byte)0xFD;
        lock (_gate)
        {
            try
            {
                using var command = _db.CreateCommand();
                command.CommandText = TSql.Translate(sql);
                foreach (SqliteParameter parameter in parameters)
                    command.Parameters.AddWithValue(parameter.ParameterName, Sqlite(parameter.Value));
                var results = new Tokens();
                using (SqliteDataReader reader = command.ExecuteReader())
                {
                    do
                    {
                        if (reader.FieldCount > 0) Result(reader, results, done);
                    } while (reader.NextResult());
                    int affected = reader.RecordsAffected;
                    reply.Bytes(results.ToArray());
                    reply.Done(done, (ushort)((affected >= 0 ? DoneCount : 0) | (inProcedure ? DoneMore : 0)), CmdOther, Math.Max(affected, 0));
                }
            }
            catch (Exception ex) when (ex is SqliteException || ex is FormatException || ex is InvalidCastException || ex is OverflowException || ex is InvalidOperationException)
            {
                reply.Error(50000, ex.Message);
                reply.Done(done, DoneError, 0, 0);
            }
        }
        if (inProcedure)
        {
            reply.Byte(0x79);
            reply.Bytes(BitConverter.GetBytes(0));
            reply.Done(0xFE, 0, 0, 0);
        }
    }

    static object Sqlite(object value) => value switch
    {
        bool flag => flag ? 1 : 0,
        DateTime date => date.ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture),
        _ => value,
    };

    // COLMETADATA, the rows and their DONE; column types from the declared types.
    static void Result(SqliteDataReader reader, Tokens reply, byte done)
    {
        var rows = new List<object[]>();
        var types = new ColumnType[reader.FieldCount];
        while (reader.Read())
        {
            if (rows.Count == 0)
                for (int i = 0; i < types.Length; i++) types[i] = Type(reader.GetDataTypeName(i));
            var row = new object[reader.FieldCount];
            reader.GetValues(row);
            rows.Add(row);
        }
        if (rows.Count == 0)
            for (int i = 0; i < types.Length; i++) types[i] = Type(reader.GetDataTypeName(i));

        var metadata = new Tokens();
        metadata.UShort((ushort)types.Length);
        for (int i = 0; i < types.Length; i++)
        {
            metadata.Bytes(BitConverter.GetBytes(0));
            metadata.UShort(0x0001);
            switch (types[i])
            {
                case ColumnType.Int: metadata.Bytes(new byte[] { 0x26, 4 }); break;
                case ColumnType.BigInt: metadata.Bytes(new byte[] { 0x26, 8 }); break;
                case ColumnType.Float: metadata.Bytes(new byte[] { 0x6D, 8 }); break;
                case ColumnType.Bit: metadata.Bytes(new byte[] { 0x68, 1 }); break;
                case ColumnType.DateTime: metadata.Bytes(new byte[] { 0x6F, 8 }); break;
                default: metadata.Byte(0xE7); metadata.UShort(8000); metadata.Bytes(Collation); break;
            }
            metadata.Bytes(Tokens.BVarChar(reader.GetName(i)));
        }
        reply.Byte(0x81);
        reply.Bytes(metadata.ToArray());
        foreach (object[] row in rows)
        {
            reply.Byte(0xD1);
            for (int i = 0; i < types.Length; i++) reply.Bytes(Cell(types[i], row[i]));
        }
        reply.Done(done, DoneMore | DoneCount, CmdSelect, rows.Count);
    }

    static ColumnType Type(string declared)
    {
        declared = declared.ToUpperInvariant();
        if (declared.Contains("BIGINT")) return ColumnType.BigInt;
        if (declared.Contains("INT")) return ColumnType.Int;
        if (declared.Contains("FLOAT") || declared.Contains("REAL") || declared.Contains("DOUBLE")) return ColumnType.Float;
        if (declared.Contains("BIT")) return ColumnType.Bit;
        if (declared.Contains("DATE")) return ColumnType.DateTime;
        return ColumnType.NVarChar;
    }

    static byte[] Cell(ColumnType type, object value)
    {
        var invariant = CultureInfo.InvariantCulture;
        if (value is DBNull)
            return type == ColumnType.NVarChar ? new byte[] { 0xFF, 0xFF } : new byte[] { 0 };
        switch (type)
        {
            case ColumnType.Int: return Sized(BitConverter.GetBytes(Convert.ToInt32(value, invariant)));
            case ColumnType.BigInt: return Sized(BitConverter.GetBytes(Convert.ToInt64(value, invariant)));
            case ColumnType.Float: return Sized(BitConverter.GetBytes(Convert.ToDouble(value, invariant)));
            case ColumnType.Bit: return Sized(new[] { (byte)(value is string flag ? (bool.Parse(flag) ? 1 : 0) : Convert.ToInt64(value, invariant) != 0 ? 1 : 0) });
            case ColumnType.DateTime:
                DateTime date = DateTime.Parse(Convert.ToString(value, invariant), invariant);
                int days = (int)(date.Date - Epoch).TotalDays;
                uint ticks = (uint)Math.Round((date - date.Date).TotalMilliseconds * 3 / 10);
                return Sized(BitConverter.GetBytes(days).Concat(BitConverter.GetBytes(ticks)).ToArray());
            default:
                byte[] text = Encoding.Unicode.GetBytes(Convert.ToString(value, invariant));
                return BitConverter.GetBytes((ushort)text.Length).Concat(text).ToArray();
        }
    }

    static byte[] Sized(byte[] value) => new[] { (byte)value.Length }.Concat(value).ToArray();
}

// The reply's tokens, little-endian as TDS writes them.
class Tokens
{
    readonly MemoryStream _data = new MemoryStream();

    public byte[] ToArray() => _data.ToArray();
    public void Byte(byte value) => _data.WriteByte(value);
    public void Bytes(byte[] value) => _data.Write(value, 0, value.Length);
    public void UShort(ushort value) => Bytes(BitConverter.GetBytes(value));
    public void BigEndian(ushort value) => Bytes(new[] { (byte)(value >> 8), (byte)value });

    public static byte[] BVarChar(string value) => new[] { (byte)value.Length }.Concat(Encoding.Unicode.GetBytes(value)).ToArray();
    static byte[] USVarChar(string value) => BitConverter.GetBytes((ushort)value.Length).Concat(Encoding.Unicode.GetBytes(value)).ToArray();

    public void Token(byte token, byte[] body)
    {
        Byte(token);
        UShort((ushort)body.Length);
        Bytes(body);
    }

    public void EnvChange(byte type, byte[] newValue) => Token(0xE3, new[] { type }.Concat(newValue).Concat(new byte[] { 0 }).ToArray());

    public void Done(byte token, ushort status, ushort command, long rows)
    {
        Byte(token);
        UShort(status);
        UShort(command);
        Bytes(BitConverter.GetBytes(rows));
    }

    // Severity 16: the client raises SqlException.
    public void Error(int number, string message) =>
        Token(0xAA, BitConverter.GetBytes(number).Concat(new byte[] { 1, 16 }).Concat(USVarChar(message))
            .Concat(BVarChar("SqlServer")).Concat(BVarChar("")).Concat(BitConverter.GetBytes(1)).ToArray());
}

// T-SQL that the project's SQL uses and SQLite lacks.
static class TSql
{
    static readonly Regex Identity = new Regex(@"\b\w+\s+IDENTITY\s*\(\s*\d+\s*,\s*\d+\s*\)", RegexOptions.IgnoreCase);
    static readonly Regex DeleteAlias = new Regex(@"^\s*DELETE\s+(?!FROM\b)(\w+)\s+FROM\s+(.*)$", RegexOptions.IgnoreCase | RegexOptions.Singleline);

    public static string Translate(string sql)
    {
        sql = Identity.Replace(sql, "INTEGER PRIMARY KEY AUTOINCREMENT");
        Match delete = DeleteAlias.Match(sql);
        if (!delete.Success) return sql;
        string alias = delete.Groups[1].Value, from = delete.Groups[2].Value;
        Match table = Regex.Match(from, $@"\b(\w+)\s+(?:AS\s+)?{Regex.Escape(alias)}\b", RegexOptions.IgnoreCase);
        return $"DELETE FROM {table.Groups[1].Value} WHERE rowid IN (SELECT {alias}.rowid FROM {from.TrimEnd().TrimEnd(';')})";
    }
}

// T-SQL LIKE: % and _, [..] and [^..] classes, an optional escape character; case-insensitive.
static class Like
{
    public static bool? Match(string pattern, string value, string escape)
    {
        if (pattern == null || value == null) return null;
        var regex = new StringBuilder("^");
        for (int i = 0; i < pattern.Length; i++)
        {
            char c = pattern[i];
            if (!string.IsNullOrEmpty(escape) && c == escape[0] && i + 1 < pattern.Length)
                regex.Append(Regex.Escape(pattern[++i].ToString()));
            else if (c == '%') regex.Append(".*");
            else if (c == '_') regex.Append('.');
            else if (c == '[' && pattern.IndexOf(']', i + 1) > i + 1)
            {
                int end = pattern.IndexOf(']', i + 1);
                string set = pattern.Substring(i + 1, end - i - 1);
                regex.Append('[').Append(set.StartsWith("^") ? "^" + Regex.Escape(set.Substring(1)) : Regex.Escape(set)).Append(']');
                i = end;
            }
            else regex.Append(Regex.Escape(c.ToString()));
        }
        return Regex.IsMatch(value, regex.Append('$').ToString(), RegexOptions.IgnoreCase | RegexOptions.Singleline);
    }
}
