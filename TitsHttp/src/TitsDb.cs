/*
 * Wraps one OleDb connection to a database file, by default through the Jet 4.0 provider, plus one
 * command object that every query method reuses. The constructors build the connection string and
 * open the connection; failures are stored in ErrorMessage instead of being thrown. The command
 * exists only after Open succeeds, so every query depends on a successful open. The list-returning
 * queries catch errors and return null, while the single-value Get lookups let exceptions
 * propagate. QueryObject builds a criteria string and hands it to Query, which copies matching
 * titles rows into a fixed ten-column DataTable.
 */
using System;
using System.Data;
using System.Collections.Generic;
using System.Data.OleDb;
using System.Text;
using System.Windows.Forms;

namespace TitsHttp
{
	public class TitsDb
	{
		private OleDbConnection conn;
		/// <summary>
		/// Created in Open and shared by every query, which each overwrite CommandText; Query
		/// clears Parameters afterwards so later queries do not inherit bound values.
		/// </summary>
		private OleDbCommand command;
		public string ErrorMessage = "";
		public string ConnString;

		public TitsDb(string dbPath)
		{
			try
			{
				this.ConnString = TitsDb.GetConnString(dbPath, false);
				conn = new OleDbConnection(this.ConnString);
				this.Open();
			}
			catch (Exception exc)
			{
				this.ErrorMessage = exc.Message;
			}
		}

		/// <summary>
		/// Reads Tits.ini from the executable's folder, splits on '=' and uses the trimmed second
		/// piece as the file path: "db = C:\a.mdb" gives "C:\a.mdb". Text without '=' throws
		/// IndexOutOfRangeException, which is caught into ErrorMessage.
		/// </summary>
		public TitsDb()
		{
			try
			{
				String iniData = System.IO.File.ReadAllText(
					Application.StartupPath + "\\Tits.ini");
				String[] values = iniData.Split(new char[] { '=' });
				string dbFileName = values[1].Trim();

				this.ConnString = TitsDb.GetConnString(dbFileName, false);
				conn = new OleDbConnection(this.ConnString);
				this.Open();
			}
			catch (Exception exc)
			{
				this.ErrorMessage = exc.Message;
			}
		}

		public bool Open()
		{
			// Returns true early if already open. If conn is null, after Close or a failed
			// constructor, conn.Open throws, and the catch turns that into false.
			if (conn != null && conn.State == System.Data.ConnectionState.Open)
				return true;
			bool isOpen = true;
			try
			{
				conn.Open();
				isOpen = conn.State == System.Data.ConnectionState.Open;
				if (isOpen)
				{
					command = new OleDbCommand();
					command.Connection = this.conn;
				}
			}
			catch (Exception exc)
			{
				isOpen = false;
				this.ErrorMessage = exc.Message;
			}
			return isOpen;
		}

		public void Close()
		{
			if (this.conn != null)
			{
				this.conn.Close();
				// Once this is null, Open can only return false, so a new instance is needed to
				// reconnect.
				this.conn = null;
			}
		}

		public static string GetConnString(string filename, bool Access2007)
		{
			OleDbConnectionStringBuilder builder =
					new OleDbConnectionStringBuilder();
			// True selects the ACE 12.0 provider; both constructors pass false.
			if (Access2007)
				builder["Provider"] = "Microsoft.ACE.OLEDB.12.0";
			else
				builder["Provider"] = "Microsoft.JET.OLEDB.4.0";
			builder["Data Source"] = filename;
			return builder.ToString();
		}

		private static string EscapeLiteral(string value)
		{
			// Doubles single quotes so the value can sit inside a quoted SQL literal: O'Neil
			// becomes O''Neil. Null becomes an empty string.
			return (value ?? "").Replace("'", "''");
		}

		/// <summary>
		/// The criteria string is appended after WHERE, and values bind in order to its ?
		/// placeholders. Columns are read by position 0 to 9, so the titles column order must
		/// match. A failed read returns null.
		/// </summary>
		public System.Data.DataTable Query(string criteria, params object[] values)
		{
			DataTable dt = new DataTable();
			dt.Columns.Add("主キー", System.Type.GetType("System.Int32"));
			dt.Columns.Add("タイトル", System.Type.GetType("System.String"));
			dt.Columns.Add("パス", System.Type.GetType("System.String"));
			dt.Columns.Add("サムネイル", System.Type.GetType("System.String"));
			dt.Columns.Add("グループ・作者", System.Type.GetType("System.String"));
			dt.Columns.Add("分類", System.Type.GetType("System.String")); // カテゴリ
			dt.Columns.Add("情報", System.Type.GetType("System.String"));
			dt.Columns.Add("オブジェクト区分", System.Type.GetType("System.Int32"));
			dt.Columns.Add("タグ", System.Type.GetType("System.Int32"));
			dt.Columns.Add("タイムスタンプ", System.Type.GetType("System.Int32"));

			OleDbDataReader reader = null;
			try
			{
				command.CommandText = "SELECT * FROM [titles] WHERE " + criteria;
				foreach (object value in values) command.Parameters.AddWithValue("?", value);
				reader = command.ExecuteReader();
				while (reader.Read())
				{
					DataRow row = dt.NewRow();
					row[0] = reader.GetInt32(0); // n             (主キー)
					row[1] = reader.GetString(1); // caption       (title)
					row[2] = reader.GetString(2); // path          (path)
					row[3] = reader.GetString(3); // thumb
					row[4] = reader.GetString(4); // author        (group)
					row[5] = reader.GetString(5); // category
					row[6] = reader.GetString(6); // information
					row[7] = reader.GetInt32(7); // type
					row[8] = reader.GetInt32(8); // tag
					row[9] = reader.GetInt32(9); // timestamp
					dt.Rows.Add(row);
				}
			}
			catch (Exception exc)
			{
				this.ErrorMessage = exc.Message;
				dt = null;
			}
			finally
			{
				command.Parameters.Clear();
				if (reader != null)
					reader.Close();
			}

			return dt;
		}

		// 主キーでオブジェクトファイルへのパスを検索します
		public string GetPath(int pk)
		{
			command.CommandText = "SELECT [path] FROM titles WHERE n = " + pk.ToString();
			return (string)command.ExecuteScalar();
		}

		public string GetTitle(int pk)
		{
			command.CommandText = "SELECT [caption] FROM titles WHERE n = " + pk.ToString();
			return (string)command.ExecuteScalar();
		}

		// オブジェクト区分を返します（主キー指定）
		public int GetObjectType(int pk)
		{
			int? obj_type = -1; // nullable 型
			command.CommandText = "SELECT [type] FROM titles WHERE n = " + pk.ToString();
			// ExecuteScalar gives null when no row matches, so a missing key returns -1.
			obj_type = (int?)command.ExecuteScalar();
			if (obj_type == null)
				return -1;
			else
				return obj_type.Value;
		}

		public string GetCategory(int pk)
		{
			command.CommandText = "SELECT [category] FROM titles WHERE n = " + pk.ToString();
			// Using as string yields null both for no row and for a database null.
			return command.ExecuteScalar() as string;
		}

		public string GetAuthor(int pk)
		{
			command.CommandText = "SELECT [author] FROM titles WHERE n = " + pk.ToString();
			return command.ExecuteScalar() as string;
		}

		public string[] QueryCategories()
		{
			List<string> ret = new List<string>();
			OleDbDataReader reader = null;
			try
			{
				command.CommandText = "SELECT [category] FROM [categories]";
				reader = command.ExecuteReader();
				while (reader.Read())
				{
					string category = reader.GetString(0);
					ret.Add(category);
				}
			}
			catch (Exception exc)
			{
				this.ErrorMessage = exc.Message;
				ret = null;
			}
			finally
			{
				if (reader != null)
					reader.Close();
			}
			// Null signals failure, distinct from an empty array for no categories.
			return ret == null ? null : ret.ToArray();
		}

		public string[] QueryGroups(string cat)
		{
			List<string> ret = new List<string>();
			OleDbDataReader reader = null;
			try
			{
				command.CommandText =
						"SELECT DISTINCT [author] FROM [titles] WHERE [category]='" +
						EscapeLiteral(cat) + "'";
				reader = command.ExecuteReader();
				while (reader.Read())
				{
					string author = reader.GetString(0);
					ret.Add(author);
				}
			}
			catch (Exception exc)
			{
				this.ErrorMessage = exc.Message;
				ret = null;
			}
			finally
			{
				if (reader != null)
					reader.Close();
			}
			return ret == null ? null : ret.ToArray();
		}

		public System.Data.DataTable QueryObject(string cat, string group)
		{
			// Literals are escaped inline, so Query is called with no parameter values.
			String criteria = "[category]='" + EscapeLiteral(cat) + "' and author='" + EscapeLiteral(group) + "'";
			return this.Query(criteria);
		}
	}
}
