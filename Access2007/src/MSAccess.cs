/*
 * Wraps one OleDbConnection to an Access database file. Set FileName, and optionally Provider,
 * then call Connect. After that, run SQL through Query, Execute or RunSQL, and finish with Close.
 * Every command shares this one connection.
 */
using System;
using System.Text;
using System.Windows.Forms;
using System.IO;           // FileStream入出力
using System.Data;         // リレーショナルデータアクセスサポート
using System.Data.OleDb;     // OLE DB経由によるデータ取得/更新

namespace Access2007
{
	/// <summary>
	/// データベースアクセサリライブラリ
	/// </summary>
	class MSAccess
	{
		private OleDbConnection conn1;

		public string Provider { get; set; }
		public string FileName { get; set; }

		// コンストラクタ
		public MSAccess()
		{
			conn1 = new OleDbConnection();
		}
		// 接続文字列を取得する
		public string GetConnString()
		{
			OleDbConnectionStringBuilder cstr = new OleDbConnectionStringBuilder();
			// プロバイダに Access の OLE DB オブジェクトを指定する
			if (string.IsNullOrEmpty(Provider)) {
				// The default is written back to Provider, so later calls reuse it.
				Provider = "Microsoft.JET.OLEDB.4.0";
			}
			cstr["Provider"] = Provider;

			// データベースのファイル名を指定する
			cstr["Data Source"] = FileName;

			// OLE DBの接続文字列を返す
			return cstr.ToString();
		}
		// データベースに接続する
		public void Connect()
		{
			// ConnectionStringの設定
			conn1.ConnectionString = this.GetConnString();

			// DBへ接続開始
			conn1.Open();
		}
		// データベースを切断する
		public void Close()
		{
			conn1.Close();
		}
		// SQLを発行する
		public DataSet Query(string sql)
		{
			// データベースへアクセス
			DataSet ds = new DataSet();	// DataSetのインスタンス化

			// OleDbCommandのインスタンス化
			OleDbCommand cmd1 = new OleDbCommand(sql, conn1);

			//データベースへアクセスする
			OleDbDataAdapter da = new OleDbDataAdapter(cmd1);

			// データセットへデータ転送する
			da.Fill(ds);

			return ds;
		}
		// SQLファイルを読み込み実行する
		public DataSet RunSQL(string filename)
		{
			// SQLファイルを読み取る
			StreamReader fp = new StreamReader(filename, Encoding.GetEncoding("Shift_JIS"));
			string sql = fp.ReadToEnd();
			fp.Close();

			// SELECT文かどうかを調べる："SELECT"が含まれているかどうかを調べる
			if (sql.IndexOf("SELECT", StringComparison.OrdinalIgnoreCase) >= 0)
			{
				// The match ignores case and position, so any file text containing SELECT takes
				// this path.
				return this.Query(sql);
			}
			else
			{
				// 書き込みアクセス
				OleDbCommand wcmd = new OleDbCommand(sql, conn1);
				wcmd.ExecuteNonQuery();
			}
			// Non-SELECT files return null, so callers must check before using the result.
			return null;
		}
		// SQLを実行する
		public int Execute(string sql)
		{
			OleDbCommand wcmd = new OleDbCommand(sql, conn1);
			// ExecuteNonQuery returns the rows affected by UPDATE, INSERT or DELETE, and -1 for
			// other statements.
			return wcmd.ExecuteNonQuery();	// 戻り値：0以上：成功
		}
		// DB接続状態を取得する
		public System.Data.ConnectionState State
		{
			get { return conn1.State; }
		}
	}
}
