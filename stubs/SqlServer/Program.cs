// Stand-in for SQL Server, for 002_DataGridExample and 005_UseADataAdapter: listens on 127.0.0.1:1433 (or the port given as
// the first argument) and speaks the part of TDS 7.4 that System.Data.SqlClient uses for them: PRELOGIN (no encryption),
// LOGIN7 (any login is accepted), SQL batches and sp_executesql calls. Each statement runs on an in-memory SQLite
// database made from Northwind.sql; results go back as INT and NVARCHAR columns, failures as SQL errors.
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using Microsoft.Data.Sqlite;

static class Program
{
	const int PacketSize = 4096;
	static readonly SqliteConnection Db = new SqliteConnection("Data Source=:memory:");

	static void Main(string[] args)
	{
		int port = args.Length > 0 ? int.Parse(args[0]) : 1433;
		Db.Open();
		using (SqliteCommand seed = Db.CreateCommand())
		{
			seed.CommandText = File.ReadAllText(Path.Combine(AppContext.BaseDirectory, "Northwind.sql"));
			seed.ExecuteNonQuery();
		}
		TcpListener listener = new TcpListener(IPAddress.Loopback, port);
		listener.Start();
		Console.WriteLine("SQL Server stand-in listening on 127.0.0.1:" + port);
		while (true)
		{
			TcpClient client = listener.AcceptTcpClient();
			new Thread(() => Serve(client)) { IsBackground = true }.Start();
		}
	}

	static void Serve(TcpClient client)
	{
		using (client)
		using (NetworkStream stream = client.GetStream())
		{
			try
			{
				byte type;
				byte[] message;
				while ((message = ReadMessage(stream, out type)) != null)
				{
					MemoryStream reply = new MemoryStream();
					BinaryWriter w = new BinaryWriter(reply);
					if (type == 0x12)
						PreLogin(w);
					else if (type == 0x10)
						LoginAck(w);
					else
					{
						try
						{
							// Every connection works on the same in-memory SQLite database, and
							// statements from all connections run one at a time under this lock,
							// unlike SQL Server, which runs sessions side by side.
							lock (Db)
							{
								if (type == 0x01)
									Execute(w, Batch(message), new List<SqliteParameter>(), false);
								else if (type == 0x03)
									Rpc(w, message);
								else
									throw new NotSupportedException("TDS message type " + type + " is not supported.");
							}
						}
						catch (Exception e)
						{
							reply.SetLength(0);
							Error(w, e.Message);
							Done(w, 0xFD, 0x02, 0, 0);
						}
					}
					WriteMessage(stream, reply.ToArray());
				}
			}
			catch (IOException)
			{
			}
		}
	}

	// One TDS message: the payloads of its packets up to the one marked end-of-message; null when the client has gone.
	static byte[] ReadMessage(Stream stream, out byte type)
	{
		MemoryStream message = new MemoryStream();
		byte[] header = new byte[8];
		type = 0;
		do
		{
			if (!ReadFully(stream, header))
				return null;
			type = header[0];
			byte[] payload = new byte[((header[2] << 8) | header[3]) - 8];
			if (!ReadFully(stream, payload))
				return null;
			message.Write(payload, 0, payload.Length);
		} while ((header[1] & 0x01) == 0);
		return message.ToArray();
	}

	static bool ReadFully(Stream stream, byte[] buffer)
	{
		for (int read = 0, n; read < buffer.Length; read += n)
			if ((n = stream.Read(buffer, read, buffer.Length - read)) == 0)
				return false;
		return true;
	}

	// A tabular result (type 4), split into packets of the default size.
	static void WriteMessage(Stream stream, byte[] payload)
	{
		int offset = 0;
		byte packetId = 1;
		do
		{
			int length = Math.Min(PacketSize - 8, payload.Length - offset);
			bool last = offset + length == payload.Length;
			// Each reply packet leaves the session id in its header at zero, where SQL Server puts
			// the connection's own.
			stream.Write(new byte[] { 4, (byte)(last ? 1 : 0), (byte)((length + 8) >> 8), (byte)(length + 8), 0, 0, packetId++, 0 }, 0, 8);
			stream.Write(payload, offset, length);
			offset += length;
		} while (offset < payload.Length);
	}

	static void PreLogin(BinaryWriter w)
	{
		// VERSION, ENCRYPTION (not supported), INSTOPT, THREADID, MARS
		byte[][] options = { new byte[] { 15, 0, 0x07, 0xD0, 0, 0 }, new byte[] { 2 }, new byte[] { 0 }, new byte[4], new byte[] { 0 } };
		int offset = options.Length * 5 + 1;
		for (int i = 0; i < options.Length; i++)
		{
			w.Write(new byte[] { (byte)i, (byte)(offset >> 8), (byte)offset, 0, (byte)options[i].Length });
			offset += options[i].Length;
		}
		w.Write((byte)0xFF);
		foreach (byte[] option in options)
			w.Write(option);
	}

	static void LoginAck(BinaryWriter w)
	{
		// The login answer reports only the collation change, where SQL Server also reports the
		// database, language and packet size it settled on.
		byte[] name = Encoding.Unicode.GetBytes("SQL Server stand-in");
		// ENVCHANGE: the default collation, which the client needs to send string parameters
		w.Write(new byte[] { 0xE3, 8, 0, 7, 5, 0x09, 0x04, 0xD0, 0x00, 0x34, 0 });
		w.Write((byte)0xAD);
		w.Write((ushort)(10 + name.Length));
		w.Write((byte)1);
		w.Write(new byte[] { 0x74, 0, 0, 4 });
		w.Write((byte)(name.Length / 2));
		w.Write(name);
		w.Write(new byte[] { 15, 0, 0x07, 0xD0 });
		Done(w, 0xFD, 0, 0, 0);
	}

	// SQL batch: ALL_HEADERS, then the statement text.
	static string Batch(byte[] message)
	{
		int headers = BitConverter.ToInt32(message, 0);
		return Encoding.Unicode.GetString(message, headers, message.Length - headers);
	}

	// sp_executesql: the statement, the parameters' declarations, then the parameters themselves.
	static void Rpc(BinaryWriter w, byte[] message)
	{
		BinaryReader r = new BinaryReader(new MemoryStream(message));
		r.ReadBytes(r.ReadInt32() - 4);
		if (r.ReadUInt16() != 0xFFFF || r.ReadUInt16() != 10)
			throw new NotSupportedException("Only sp_executesql is supported.");
		r.ReadUInt16();
		string sql = null;
		List<SqliteParameter> parameters = new List<SqliteParameter>();
		for (int i = 0; r.BaseStream.Position < r.BaseStream.Length; i++)
		{
			string name = Encoding.Unicode.GetString(r.ReadBytes(r.ReadByte() * 2));
			r.ReadByte();
			object value = ReadValue(r);
			if (i == 0)
				sql = (string)value;
			else if (i > 1)
				parameters.Add(new SqliteParameter(name, value ?? DBNull.Value));
		}
		Execute(w, sql, parameters, true);
	}

	static object ReadValue(BinaryReader r)
	{
		byte type = r.ReadByte();
		if (type == 0x26)
		{
			r.ReadByte();
			if (r.ReadByte() == 0)
				return null;
			return r.ReadInt32();
		}
		if (type != 0xE7)
			throw new NotSupportedException("Parameter type 0x" + type.ToString("X2") + " is not supported.");
		r.ReadBytes(7);
		int length = r.ReadUInt16();
		return length == 0xFFFF ? null : Encoding.Unicode.GetString(r.ReadBytes(length));
	}

	// Runs the statements and writes each result set (INT or NVARCHAR columns) or count of rows affected.
	static void Execute(BinaryWriter w, string sql, List<SqliteParameter> parameters, bool rpc)
	{
		byte done = (byte)(rpc ? 0xFF : 0xFD);
		using (SqliteCommand command = Db.CreateCommand())
		{
			command.CommandText = sql;
			command.Parameters.AddRange(parameters);
			using (SqliteDataReader reader = command.ExecuteReader())
			{
				bool rows = false;
				do
				{
					if (reader.FieldCount == 0)
						continue;
					rows = true;
					bool[] isInt = new bool[reader.FieldCount];
					w.Write((byte)0x81);
					w.Write((ushort)reader.FieldCount);
					for (int i = 0; i < reader.FieldCount; i++)
					{
						isInt[i] = reader.GetDataTypeName(i).ToUpperInvariant().Contains("INT");
						w.Write(0);
						w.Write((ushort)1);
						if (isInt[i])
							w.Write(new byte[] { 0x26, 4 });
						else
							w.Write(new byte[] { 0xE7, 0x40, 0x1F, 0x09, 0x04, 0xD0, 0x00, 0x34 });
						w.Write((byte)reader.GetName(i).Length);
						w.Write(Encoding.Unicode.GetBytes(reader.GetName(i)));
					}
					long count = 0;
					for (; reader.Read(); count++)
					{
						w.Write((byte)0xD1);
						for (int i = 0; i < reader.FieldCount; i++)
						{
							if (reader.IsDBNull(i))
								w.Write(isInt[i] ? new byte[] { 0 } : new byte[] { 0xFF, 0xFF });
							else if (isInt[i])
							{
								w.Write((byte)4);
								w.Write(Convert.ToInt32(reader.GetValue(i)));
							}
							else
							{
								byte[] text = Encoding.Unicode.GetBytes(Convert.ToString(reader.GetValue(i)));
								w.Write((ushort)text.Length);
								w.Write(text);
							}
						}
					}
					Done(w, done, 0x11, 0xC1, count);
				} while (reader.NextResult());
				if (!rows)
					Done(w, done, 0x11, 0, reader.RecordsAffected);
			}
		}
		if (rpc)
		{
			// The return status is always zero; failures reach the client only through the catch
			// in Serve.
			w.Write((byte)0x79);
			w.Write(0);
			Done(w, 0xFE, 0, 0, 0);
		}
		else
			Done(w, 0xFD, 0, 0, 0);
	}

	static void Done(BinaryWriter w, byte token, ushort status, ushort command, long count)
	{
		w.Write(token);
		w.Write(status);
		w.Write(command);
		w.Write(count);
	}

	/// <summary>
	/// Each failure goes back with the same fixed number, state and severity, whatever SQLite
	/// reported, unlike SQL Server, whose errors each carry their own.
	/// </summary>
	static void Error(BinaryWriter w, string message)
	{
		byte[] text = Encoding.Unicode.GetBytes(message);
		w.Write((byte)0xAA);
		w.Write((ushort)(4 + 1 + 1 + 2 + text.Length + 1 + 1 + 4));
		w.Write(50000);
		w.Write((byte)1);
		w.Write((byte)16);
		w.Write((ushort)message.Length);
		w.Write(text);
		w.Write((byte)0);
		w.Write((byte)0);
		w.Write(0);
	}
}
