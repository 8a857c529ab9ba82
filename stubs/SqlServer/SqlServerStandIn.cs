// Stand-in for SQL Server: a small TDS 7.4 server for the managed SqlClient of Mono, which TableInfo
// and TableInfoData reach SQL Server through. SQL Server can't be had here, so every session is handed on to
// MariaDB through MySqlConnector: the login's name, password and database become MariaDB's user,
// password and database; batches run there (EXEC proc args as CALL proc(args)), sp_executesql RPCs
// with their parameters bound, and result sets and errors come back in TDS. It listens on 127.0.0.1,
// port 1433 or SQLSERVER_STANDIN_PORT; MARIADB_HOST and MARIADB_PORT name the MariaDB server
// (default this machine, port 3306). No TLS and no Windows sign-in.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Numerics;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading;
using MySqlConnector;

namespace SqlServerStandIn
{
	public static class Program
	{
		public static void Main()
		{
			int port = int.Parse(Environment.GetEnvironmentVariable("SQLSERVER_STANDIN_PORT") ?? "1433");
			var listener = new TcpListener(IPAddress.Loopback, port);
			listener.Start();
			Console.WriteLine("SQL Server stand-in listening on 127.0.0.1:" + port);
			while (true)
			{
				TcpClient client = listener.AcceptTcpClient();
				new Thread(() => new TdsSession(client).Run()) { IsBackground = true }.Start();
			}
		}
	}

	public class TdsSession
	{
		private const byte PreLogin = 0x12, Login7 = 0x10, SqlBatch = 0x01, Rpc = 0x03, Attention = 0x06;
		private const ushort DoneMore = 0x01, DoneError = 0x02, DoneCount = 0x10, DoneAttention = 0x20;
		// SQL_Latin1_General_CP1_CI_AS: LCID 1033, case, accent, kana and width flags, sort id 52.
		private static readonly byte[] Collation = { 0x09, 0x04, 0xD0, 0x00, 0x34 };

		private readonly TcpClient client;
		private readonly Stream stream;
		private MySqlConnection mariadb;
		private byte packetId;

		public TdsSession(TcpClient client)
		{
			this.client = client;
			stream = client.GetStream();
		}

		public void Run()
		{
			try
			{
				byte type;
				byte[] message;
				while (ReadMessage(out type, out message))
				{
					var reply = new BinaryWriter(new MemoryStream(), Encoding.Unicode);
					// Any other message type, such as a transaction manager request, ends the
					// session without a reply, where SQL Server would answer it; an Attention is
					// acknowledged but cancels nothing.
					if (type == PreLogin)
						WritePreLogin(reply);
					else if (type == Login7)
						Login(message, reply);
					else if (type == SqlBatch)
						Execute(Encoding.Unicode.GetString(message, SkipHeaders(message), message.Length - SkipHeaders(message)), new List<MySqlParameter>(), reply);
					else if (type == Rpc)
						ExecuteRpc(new BinaryReader(new MemoryStream(message), Encoding.Unicode), reply);
					else if (type == Attention)
						WriteDone(reply, DoneAttention, 0);
					else
						break;
					Send(((MemoryStream)reply.BaseStream).ToArray());
				}
			}
			catch (IOException)
			{
			}
			finally
			{
				if (mariadb != null)
					mariadb.Dispose();
				client.Close();
			}
		}

		private bool ReadMessage(out byte type, out byte[] message)
		{
			var body = new MemoryStream();
			type = 0;
			byte status;
			do
			{
				byte[] header = ReadExactly(8);
				if (header == null)
				{
					message = null;
					return false;
				}
				type = header[0];
				// Only the end-of-message bit is read; the reset-connection bits, on which SQL
				// Server clears the session's state, are ignored.
				status = header[1];
				byte[] payload = ReadExactly(((header[2] << 8) | header[3]) - 8);
				if (payload == null)
				{
					message = null;
					return false;
				}
				body.Write(payload, 0, payload.Length);
			} while ((status & 0x01) == 0);
			message = body.ToArray();
			return true;
		}

		private byte[] ReadExactly(int count)
		{
			var buffer = new byte[count];
			for (int read = 0; read < count; )
			{
				int n = stream.Read(buffer, read, count - read);
				if (n == 0)
					return null;
				read += n;
			}
			return buffer;
		}

		// Tabular result packets of at most 4096 bytes, the smallest packet size a client may ask for.
		private void Send(byte[] tokens)
		{
			int offset = 0;
			do
			{
				int length = Math.Min(4088, tokens.Length - offset);
				bool last = offset + length == tokens.Length;
				int size = length + 8;
				// The SPID bytes of the header are always 0, where SQL Server sends the session's
				// id.
				stream.Write(new byte[] { 0x04, (byte)(last ? 1 : 0), (byte)(size >> 8), (byte)size, 0, 0, packetId++, 0 }, 0, 8);
				stream.Write(tokens, offset, length);
				offset += length;
			} while (offset < tokens.Length);
			stream.Flush();
		}

		private static void WritePreLogin(BinaryWriter reply)
		{
			// Options VERSION, ENCRYPTION (not supported, so no TLS), INSTOPT, THREADID, MARS, then their data.
			byte[][] data = { new byte[] { 15, 0, 0x07, 0xD0, 0, 0 }, new byte[] { 2 }, new byte[] { 0 }, new byte[4], new byte[] { 0 } };
			int offset = data.Length * 5 + 1;
			for (int option = 0; option < data.Length; option++)
			{
				reply.Write((byte)option);
				reply.Write(new[] { (byte)(offset >> 8), (byte)offset, (byte)0, (byte)data[option].Length });
				offset += data[option].Length;
			}
			reply.Write((byte)0xFF);
			foreach (byte[] value in data)
				reply.Write(value);
		}

		private void Login(byte[] login, BinaryWriter reply)
		{
			string user = LoginField(login, 40, false);
			string database = LoginField(login, 68, false);
			var target = new MySqlConnectionStringBuilder
			{
				Server = Environment.GetEnvironmentVariable("MARIADB_HOST") ?? "localhost",
				Port = uint.Parse(Environment.GetEnvironmentVariable("MARIADB_PORT") ?? "3306"),
				UserID = user,
				Password = LoginField(login, 44, true),
				Database = database,
				AllowUserVariables = true
			};
			try
			{
				mariadb = new MySqlConnection(target.ConnectionString);
				mariadb.Open();
			}
			catch (MySqlException ex)
			{
				// SQL Server's message ends after the user's name; here MariaDB's own message is
				// added.
				WriteError(reply, 18456, 14, "Login failed for user '" + user + "'. " + ex.Message);
				WriteDone(reply, DoneError, 0);
				return;
			}
			// No ENVCHANGE for packet size or language follows, as SQL Server sends; the LOGIN7
			// record's packet size, language and option flags are ignored.
			WriteToken(reply, 0xE3, body =>
			{
				body.Write((byte)1);
				WriteBVarChar(body, mariadb.Database);
				WriteBVarChar(body, "master");
			});
			WriteToken(reply, 0xE3, body =>
			{
				body.Write((byte)7);
				body.Write((byte)Collation.Length);
				body.Write(Collation);
				body.Write((byte)0);
			});
			WriteToken(reply, 0xAD, body =>
			{
				body.Write((byte)1);
				body.Write(new byte[] { 0x74, 0x00, 0x00, 0x04 });
				WriteBVarChar(body, "SQL Server stand-in");
				body.Write(new byte[] { 15, 0, 0x07, 0xD0 });
			});
			WriteDone(reply, 0, 0);
		}

		// A LOGIN7 field: its offset and length in characters at the given place of the fixed part. The
		// password's bytes are sent with their nibbles swapped and XORed with 0xA5.
		private static string LoginField(byte[] login, int place, bool password)
		{
			int offset = BitConverter.ToUInt16(login, place);
			var bytes = new byte[BitConverter.ToUInt16(login, place + 2) * 2];
			Array.Copy(login, offset, bytes, 0, bytes.Length);
			if (password)
				for (int i = 0; i < bytes.Length; i++)
				{
					int b = bytes[i] ^ 0xA5;
					bytes[i] = (byte)(((b & 0x0F) << 4) | (b >> 4));
				}
			return Encoding.Unicode.GetString(bytes);
		}

		private static int SkipHeaders(byte[] message)
		{
			return BitConverter.ToInt32(message, 0);
		}

		// Only sp_executesql (procedure id 10) is called: its statement, its declarations (not needed,
		// MariaDB binds by name) and the parameters' values.
		private void ExecuteRpc(BinaryReader rpc, BinaryWriter reply)
		{
			rpc.BaseStream.Position = rpc.ReadInt32();
			ushort nameLength = rpc.ReadUInt16();
			bool executeSql = nameLength == 0xFFFF
				? rpc.ReadUInt16() == 10
				: new string(rpc.ReadChars(nameLength)).Equals("sp_executesql", StringComparison.OrdinalIgnoreCase);
			rpc.ReadUInt16();
			var parameters = new List<MySqlParameter>();
			while (rpc.BaseStream.Position < rpc.BaseStream.Length)
			{
				string name = new string(rpc.ReadChars(rpc.ReadByte()));
				rpc.ReadByte();
				parameters.Add(new MySqlParameter(name, ReadValue(rpc)));
			}
			// SQL Server runs any procedure named or numbered in an RPC; here every other one gets
			// error 2812.
			if (!executeSql || parameters.Count < 2)
			{
				WriteError(reply, 2812, 16, "The stand-in runs only sp_executesql with a statement.");
				WriteDone(reply, DoneError, 0);
				return;
			}
			string statement = (string)parameters[0].Value;
			parameters.RemoveRange(0, 2);
			Execute(statement, parameters, reply);
		}

		private static object ReadValue(BinaryReader rpc)
		{
			byte type = rpc.ReadByte();
			switch (type)
			{
				case 0xE7: // NVARCHAR
				case 0xEF: // NCHAR
					ushort maxLength = rpc.ReadUInt16();
					rpc.ReadBytes(5);
					byte[] text = maxLength == 0xFFFF ? ReadPlp(rpc) : ReadShortBytes(rpc);
					return text == null ? DBNull.Value : (object)Encoding.Unicode.GetString(text);
				case 0x26: // INTN
				case 0x68: // BITN
				case 0x6D: // FLTN
					rpc.ReadByte();
					byte length = rpc.ReadByte();
					if (length == 0)
						return DBNull.Value;
					byte[] value = rpc.ReadBytes(length);
					if (type == 0x68)
						return value[0] != 0;
					if (type == 0x6D)
						return length == 4 ? BitConverter.ToSingle(value, 0) : BitConverter.ToDouble(value, 0);
					return length == 1 ? value[0] : length == 2 ? BitConverter.ToInt16(value, 0)
						: length == 4 ? BitConverter.ToInt32(value, 0) : (object)BitConverter.ToInt64(value, 0);
				default:
					// SQL Server takes parameters of every TDS type; here any type but the five
					// above ends in this exception.
					throw new NotSupportedException("The stand-in takes no parameters of TDS type 0x" + type.ToString("X2") + ".");
			}
		}

		private static byte[] ReadShortBytes(BinaryReader rpc)
		{
			ushort length = rpc.ReadUInt16();
			return length == 0xFFFF ? null : rpc.ReadBytes(length);
		}

		private static byte[] ReadPlp(BinaryReader rpc)
		{
			if (rpc.ReadUInt64() == ulong.MaxValue)
				return null;
			var data = new MemoryStream();
			for (int chunk = rpc.ReadInt32(); chunk > 0; chunk = rpc.ReadInt32())
				data.Write(rpc.ReadBytes(chunk), 0, chunk);
			return data.ToArray();
		}

		private void Execute(string sql, List<MySqlParameter> parameters, BinaryWriter reply)
		{
			var exec = Regex.Match(sql, @"^\s*EXEC(?:UTE)?\s+([\w.]+)\s*(.*?);?\s*$", RegexOptions.IgnoreCase | RegexOptions.Singleline);
			if (exec.Success)
				sql = "CALL " + exec.Groups[1].Value + "(" + exec.Groups[2].Value + ")";
			try
			{
				using (var command = new MySqlCommand(sql, mariadb))
				{
					command.Parameters.AddRange(parameters.ToArray());
					using (MySqlDataReader reader = command.ExecuteReader())
					{
						bool more;
						do
						{
							long rows = 0;
							if (reader.FieldCount > 0)
							{
								var columns = new TdsColumn[reader.FieldCount];
								for (int i = 0; i < columns.Length; i++)
									columns[i] = new TdsColumn(reader, i);
								WriteColumns(reply, columns);
								for (; reader.Read(); rows++)
								{
									reply.Write((byte)0xD1);
									for (int i = 0; i < columns.Length; i++)
										columns[i].WriteValue(reply, reader.GetValue(i));
								}
							}
							else
								rows = Math.Max(reader.RecordsAffected, 0);
							more = reader.NextResult();
							WriteDone(reply, (ushort)(DoneCount | (more ? DoneMore : 0)), rows);
						} while (more);
					}
				}
			}
			catch (MySqlException ex)
			{
				WriteError(reply, ex.Number, 16, ex.Message);
				WriteDone(reply, DoneError, 0);
			}
		}

		private static void WriteColumns(BinaryWriter reply, TdsColumn[] columns)
		{
			reply.Write((byte)0x81);
			reply.Write((ushort)columns.Length);
			foreach (TdsColumn column in columns)
			{
				reply.Write(0u);
				// Every column goes out with user type 0 and only the nullable flag, where SQL
				// Server reports each column's own nullability, identity and updatability.
				reply.Write((ushort)0x0001);
				column.WriteTypeInfo(reply);
				WriteBVarChar(reply, column.Name);
			}
		}

		private static void WriteError(BinaryWriter reply, int number, byte severity, string message)
		{
			WriteToken(reply, 0xAA, body =>
			{
				// MariaDB's error number is passed on unchanged, so it is not SQL Server's number
				// for the same error; state and line are always 1 and the procedure name is empty.
				body.Write(number);
				body.Write((byte)1);
				body.Write(severity);
				body.Write((ushort)message.Length);
				body.Write(Encoding.Unicode.GetBytes(message));
				WriteBVarChar(body, "SQL Server stand-in");
				WriteBVarChar(body, "");
				body.Write(1);
			});
		}

		private static void WriteDone(BinaryWriter reply, ushort status, long rows)
		{
			reply.Write((byte)0xFD);
			reply.Write(status);
			// The current-command field is always 0, where SQL Server gives the kind of statement.
			reply.Write((ushort)0);
			reply.Write(rows);
		}

		private static void WriteToken(BinaryWriter reply, byte token, Action<BinaryWriter> write)
		{
			var body = new BinaryWriter(new MemoryStream(), Encoding.Unicode);
			write(body);
			byte[] bytes = ((MemoryStream)body.BaseStream).ToArray();
			reply.Write(token);
			reply.Write((ushort)bytes.Length);
			reply.Write(bytes);
		}

		internal static void WriteBVarChar(BinaryWriter writer, string text)
		{
			writer.Write((byte)text.Length);
			writer.Write(Encoding.Unicode.GetBytes(text));
		}

		// One result column: MariaDB's type as the SQL Server type that SqlClient reads back as the same
		// .NET type (int, bigint, bit, float, decimal, datetime); anything else as nvarchar(max).
		private class TdsColumn
		{
			public readonly string Name;
			private readonly byte type;
			private readonly byte length;
			private readonly byte scale;

			public TdsColumn(MySqlDataReader reader, int ordinal)
			{
				Name = reader.GetName(ordinal);
				switch (Type.GetTypeCode(reader.GetFieldType(ordinal)))
				{
					case TypeCode.Boolean: type = 0x68; length = 1; break;
					case TypeCode.SByte: case TypeCode.Byte: case TypeCode.Int16: case TypeCode.UInt16: case TypeCode.Int32:
						type = 0x26; length = 4; break;
					case TypeCode.UInt32: case TypeCode.Int64: case TypeCode.UInt64: type = 0x26; length = 8; break;
					case TypeCode.Single: case TypeCode.Double: type = 0x6D; length = 8; break;
					case TypeCode.Decimal:
						type = 0x6A; length = 17;
						scale = (byte)Math.Min(reader.GetColumnSchema()[ordinal].NumericScale ?? 0, 28);
						break;
					case TypeCode.DateTime: type = 0x6F; length = 8; break;
					default: type = 0xE7; break;
				}
			}

			public void WriteTypeInfo(BinaryWriter writer)
			{
				writer.Write(type);
				if (type == 0xE7)
				{
					writer.Write((ushort)0xFFFF);
					writer.Write(Collation);
				}
				else
					writer.Write(length);
				if (type == 0x6A)
				{
					// Precision is always 38, where SQL Server sends the column's own.
					writer.Write((byte)38);
					writer.Write(scale);
				}
			}

			public void WriteValue(BinaryWriter writer, object value)
			{
				if (type == 0xE7)
				{
					if (value is DBNull)
					{
						writer.Write(ulong.MaxValue);
						return;
					}
					byte[] text = Encoding.Unicode.GetBytes(value is byte[] ? Encoding.UTF8.GetString((byte[])value) : Convert.ToString(value, CultureInfo.InvariantCulture));
					writer.Write((ulong)text.Length);
					if (text.Length > 0)
					{
						writer.Write(text.Length);
						writer.Write(text);
					}
					writer.Write(0);
					return;
				}
				if (value is DBNull)
				{
					writer.Write((byte)0);
					return;
				}
				writer.Write(length);
				switch (type)
				{
					case 0x68: writer.Write(Convert.ToBoolean(value)); break;
					case 0x26:
						if (length == 4)
							writer.Write(Convert.ToInt32(value));
						else
							writer.Write(value is ulong ? unchecked((long)(ulong)value) : Convert.ToInt64(value));
						break;
					case 0x6D: writer.Write(Convert.ToDouble(value)); break;
					case 0x6F:
						var date = (DateTime)value;
						writer.Write((int)(date.Date - new DateTime(1900, 1, 1)).TotalDays);
						writer.Write((uint)Math.Round(date.TimeOfDay.TotalMilliseconds * 0.3));
						break;
					default:
						decimal number = decimal.Round((decimal)value, scale);
						int[] bits = decimal.GetBits(number);
						var mantissa = new BigInteger((uint)bits[0]) | (new BigInteger((uint)bits[1]) << 32) | (new BigInteger((uint)bits[2]) << 64);
						mantissa *= BigInteger.Pow(10, scale - ((bits[3] >> 16) & 0xFF));
						writer.Write((byte)(number < 0 ? 0 : 1));
						var bytes = new byte[16];
						byte[] raw = mantissa.ToByteArray();
						Array.Copy(raw, bytes, Math.Min(raw.Length, 16));
						writer.Write(bytes);
						break;
				}
			}
		}
	}
}
