/*
 * Wraps an Access database of titles reached through OleDb. The constructor prepares the file and
 * connection string, Open connects and creates the shared command1, and the other methods read or
 * change the titles, pknumber and types tables. Most methods report failure with -1, false, null
 * or an empty array, leaving the exception text in ErrorMessage instead of throwing. Methods that
 * build their SQL as text reuse command1, so Open must succeed before them; methods with ?
 * placeholders get a fresh command from CreateCommand on the same connection. New primary keys
 * come from the single counter row in pknumber through GetNumber and CheckNumber.
 */
using Tits.Function;

namespace Tits
{
    public partial class TitleClass
    {
        // INSERT文
        private const string InsertCommand = "insert into titles values({0},'{1}','{2}','{3}','{4}','{5}','{6}',{7},{8},{9});";
        // UPDATE文
        private const string UpdateCommand = "update titles set [caption]='{1}',[path]='{2}',[image]='{3}', [author]='{4}', [category]='{5}',[info]='{6}',[type]={7},[tag]={8} where n={0};";

        /// <summary>
        /// データベースファイルのパス
        /// </summary>
        public string DbPath;

        /// <summary>
        /// データベースコネクション文字列
        /// </summary>
        public string connString;

        /// <summary> エラーメッセージ </summary>
        public string ErrorMessage = "";

        /// <summary>
        /// OleDb 接続オブジェクト
        /// </summary>
        protected System.Data.OleDb.OleDbConnection conn1;

        /// <summary>
        /// OleDb コマンドオブジェクト
        /// </summary>
        protected System.Data.OleDb.OleDbCommand command1;

        /// <summary>
        /// Stores the path and connection string, copies the DBFile template named in the settings
        /// when db_path does not exist yet, then creates the connection without opening it; a
        /// failing copy throws out of the constructor.
        /// </summary>
        public TitleClass(string db_path, bool Access2007)
        {
            DbPath = db_path;
            connString = GetConnString(db_path, Access2007);
            if (!System.IO.File.Exists(db_path))
            {
                System.IO.File.Copy(Properties.Settings.Default.DBFile, db_path);
            }
            conn1 = new System.Data.OleDb.OleDbConnection(connString);
        }

        /// <summary>
        /// ファイル名からコネクション文字列を取得
        /// </summary>
        /// <param name="filename">ファイル名</param>
        /// <param name="Access2007">Access2007 形式の場合 True</param>
        /// <returns>コネクション文字列</returns>
        public static string GetConnString(string filename, bool Access2007)
        {
            System.Data.OleDb.OleDbConnectionStringBuilder sb = new System.Data.OleDb.OleDbConnectionStringBuilder();
            // ACE 12.0 can read the newer .accdb format, while Jet 4.0 handles only the older .mdb
            // files.
            if (Access2007)
            {
                sb["Provider"] = "Microsoft.ACE.OLEDB.12.0";
            }
            else
            {
                sb["Provider"] = "Microsoft.JET.OLEDB.4.0";
            }
            sb["Data Source"] = filename;
            // The builder quotes the Data Source value when it contains characters such as a
            // semicolon, so the path cannot split the connection string.
            return sb.ToString();
        }

        /// <summary>
        /// パラメータ付きコマンドを作成
        /// </summary>
        /// <param name="text">SQL コマンド（パラメータは ?）</param>
        /// <param name="values">パラメータ値</param>
        /// <returns>コマンド</returns>
        private System.Data.OleDb.OleDbCommand CreateCommand(string text, params string[] values)
        {
            // The command is tied to conn1 only and leaves command1 untouched, so the connection
            // must be open before the caller executes it.
            System.Data.OleDb.OleDbCommand cmd = new System.Data.OleDb.OleDbCommand(text, conn1);

            foreach (string v in values)
            {
                // OleDb binds ? placeholders by position and ignores the name, so values must
                // follow the order of the ?s in the text; a null value is sent as an empty string,
                // never as DBNull.
                cmd.Parameters.AddWithValue("?", v ?? "");
            }

            return cmd;
        }

        /// <summary>
        /// データベースを開く
        /// </summary>
        /// <returns>成功：True, 失敗：False</returns>
        public bool Open()
        {
            // An already open connection returns true at once and keeps the existing command1
            // rather than creating another.
            if ((conn1 != null) && (conn1.State == System.Data.ConnectionState.Open))
            {
                return true;
            }

            bool ret = true;

            try
            {
                conn1.Open();

                ret = (conn1.State == System.Data.ConnectionState.Open);
                
                if (ret)
                {
                    // command1 exists only after a successful open; every method that sets
                    // command1.CommandText relies on this and throws a NullReferenceException if
                    // Open was never successful.
                    command1 = new System.Data.OleDb.OleDbCommand();
                    command1.Connection = conn1;
                }
            }
            catch (System.Exception ex)
            {
                ret = false;
                // ErrorMessage is written only in catch blocks and never cleared, so it holds the
                // text of the most recent failure in any method, not necessarily of the last call.
                this.ErrorMessage = ex.Message;
            }
            
            return ret;
        }
        
        /// <summary>
        /// データベースを閉じる
        /// </summary>
        public void Close()
        {
            if (conn1 != null)
            {
                // After this, conn1 is null; a later Open catches the resulting exception and
                // returns false, so a closed TitleClass is not reopened and a new instance is
                // needed.
                conn1.Close();
                command1 = null;
                conn1 = null;
            }
        }

        /// <summary>
        /// データベースに接続している System.Data.Common.DbCommandオブジェクト
        /// </summary>
        public System.Data.OleDb.OleDbCommand CommandObject
        {
            get
            {
                // Null until Open succeeds and again after Close.
                return command1;
            }
        }

        /// <summary>
        /// タイトルが存在するかどうか検査
        /// </summary>
        /// <param name="caption">タイトル</param>
        /// <returns>True：タイトルが存在する</returns>
        public bool Exists(string caption)
        {
            bool ret;
            
            try
            {
                // The caption goes in as a parameter, so unlike Insert and Update no quote
                // doubling is needed here.
                System.Data.OleDb.OleDbCommand cmd = this.CreateCommand("SELECT count(n) FROM [titles] WHERE [caption]=?", caption);

                object o = cmd.ExecuteScalar();

                // Any count above zero means at least one title has this caption; a database error
                // also returns false, so check ErrorMessage to tell the two apart.
                ret = ((int)o > 0);
            }
            catch (System.Data.OleDb.OleDbException ex)
            {
                ret = false;

                this.ErrorMessage = ex.Message;
            }

            return ret;
        }        

        /// <summary>
        /// パスが存在するかどうか検査
        /// </summary>
        /// <param name="path">パス</param>
        /// <returns>True：パスが存在する</returns>
        public bool ExistsPath(string path)
        {
            bool ret;

            try
            {
                // Same pattern as Exists but matching the path column, with the same false result
                // on both a miss and an error.
                System.Data.OleDb.OleDbCommand cmd = this.CreateCommand("SELECT count(n) FROM [titles] WHERE [path]=?", path);

                int n = (int)cmd.ExecuteScalar();

                ret = (n > 0);
            }
            catch (System.Data.OleDb.OleDbException ex)
            {
                ret = false;

                this.ErrorMessage = ex.Message;
            }

            return ret;
        }

        /// <summary>
        /// レコードを追加
        /// </summary>
        /// <param name="rec">追加レコード</param>
        /// <returns>成功：0</returns>
        public int Insert(TitleRecord rec)
        {
            int ret = ErrorCode.SUCCESS;

            try
            {
                int tstamp = this.GetTimeStamp();

                // SQLの特殊文字をエスケープ
                string ca = rec.caption.Replace("'", "''");
                // Doubling each quote keeps the value inside its '...' literal in InsertCommand,
                // e.g. It's becomes It''s; a null field throws a NullReferenceException, which the
                // OleDbException catch does not take.
                string pa = rec.path.Replace("'", "''");
                string im = rec.image.Replace("'", "''");
                string au = rec.author.Replace("'", "''");
                string cat = rec.category.Replace("'", "''");

                // Author, category and path are required; an empty one returns -1 before any key
                // is taken, and ErrorMessage is left unchanged.
                if ((au == "") || (cat == "") || (pa == ""))
                {
                    return -1;
                }

                string inf = rec.info.Replace("'", "''");

                // A key of 0 means no key yet: a new one is drawn from pknumber and written back
                // into rec, so the caller sees the number that was stored.
                if (rec.n == 0)
                {
                    rec.n = this.GetNumber();
                }

                object[] param = { rec.n, ca, pa, im, au, cat, inf, rec.type, rec.tag, tstamp };

                // {0} and {7} to {9} are written bare as numbers while {1} to {6} sit inside
                // quotes, e.g. n 42, type 1, tag 0 gives values(42,'...',...,1,0,tstamp) in the
                // table's column order.
                command1.CommandText = string.Format(TitleClass.InsertCommand, param);
                
                int n = command1.ExecuteNonQuery();
                
                // No inserted row is reported as failure even though no exception was raised.
                if (n == 0)
                {
                    ret = -1;
                }
            }
            catch (System.Data.OleDb.OleDbException ex)
            {
                this.ErrorMessage = ex.Message;
                ret = -1;
            }

            return ret;
        }

        /// <summary>
        /// CSV レコードを追加
        /// </summary>
        /// <param name="strArray">追加レコード</param>
        /// <returns>成功：追加レコード数</returns>
        public int InsertCSV(string[] strArray)
        {
            int ret = 0;

            try
            {
                // Each string is one record; the loop stops at the first exception, and ret still
                // counts the rows inserted before it.
                for (int i = 0; i < strArray.Length; i++)
                {
                    // Every comma and every tab separates fields, so a value containing either
                    // character shifts all later fields one place right.
                    string[] s = strArray[i].Split(',', '\t');

                    string[] v = new string[10];
                    // Only the first ten fields are copied, so extra fields are ignored; each
                    // becomes a string parameter bound by position to the ten columns.
                    System.Array.Copy(s, v, v.Length);

                    System.Data.OleDb.OleDbCommand cmd = this.CreateCommand("insert into titles values(?,?,?,?,?,?,?,?,?,?);", v);
                    int n = cmd.ExecuteNonQuery();

                    // Only rows actually added are counted, so the result can be lower than
                    // strArray.Length even without an error.
                    if (n > 0)
                    {
                        ret++;
                    }
                }
            }
            catch (System.Exception ex)   // also a line of fewer than ten fields (Array.Copy)
            {
                this.ErrorMessage = ex.Message;
            }

            return ret;
        }

        /// <summary>
        /// タイムスタンプを取得
        /// </summary>
        /// <returns>タイムスタンプ</returns>
        private int GetTimeStamp()
        {
            System.DateTime today = System.DateTime.Today;
            // Year*10000 + Month*100 + Day packs the day as yyyymmdd, so a later day always gives
            // a larger number; month 12, day 31 contributes 1231, and DeleteTimeStamp depends on
            // this ordering.
            int tstamp = today.Year * 10000 + today.Month * 100 + today.Day;

            return tstamp;
        }

        /// <summary>
        /// レコードを更新
        /// </summary>
        /// <param name="rec">更新レコード</param>
        /// <returns>成功：0、失敗：-1</returns>
        public int Update(TitleRecord rec)
        {
            // 戻り値
            int ret = ErrorCode.SUCCESS;

            try
            {
                // SQLの特殊文字をエスケープ
                string ca = rec.caption.Replace("'", "''");
                string pa = rec.path.Replace("'", "''");
                string im = rec.image.Replace("'", "''");
                string au = rec.author.Replace("'", "''");
                string cat = rec.category.Replace("'", "''");

                // Same required fields as Insert; the update leaves tstamp untouched, so editing a
                // title does not change its standing for DeleteTimeStamp.
                if ((au == "") || (cat == "") || (pa == ""))
                {
                    return -1;
                }

                string inf = rec.info.Replace("'", "''");

                // rec.n at {0} is used only in the WHERE clause, so the key itself cannot be
                // changed by Update.
                object[] param = { rec.n, ca, pa, im, au, cat, inf, rec.type, rec.tag };

                command1.CommandText = string.Format(TitleClass.UpdateCommand, param);
                
                int n = command1.ExecuteNonQuery();
                
                // Zero rows means no title has key rec.n.
                if (n == 0)
                {
                    ret = -1;
                }
            }
            catch (System.Data.OleDb.OleDbException ex)
            {
                this.ErrorMessage = ex.Message;
                ret = -1;
            }

            return ret;
        }

        /// <summary>
        /// 分類を変更
        /// </summary>
        /// <param name="before">分類（変更前）</param>
        /// <param name="after">分類（変更後）</param>
        /// <returns>成功：0、失敗：-1</returns>
        public int UpdateCategory(string before, string after)
        {
            // An empty new category returns -1 before touching the database; ErrorMessage is not
            // set for this case.
            if (after == "")
            {
                return -1;
            }
            
            int ret = ErrorCode.SUCCESS;

            try
            {
                // after fills the SET placeholder and before the WHERE one; -1 also results when
                // no title had the old category.
                System.Data.OleDb.OleDbCommand cmd = this.CreateCommand("UPDATE [titles] SET [category]=? WHERE [category]=?", after, before);
                int n = cmd.ExecuteNonQuery();

                if (n == 0)
                {
                    ret = -1;
                }
            }
            catch (System.Data.OleDb.OleDbException ex)
            {
                this.ErrorMessage = ex.Message;

                ret = -1;
            }

            return ret;
        }
        
        /// <summary>
        /// グループ・作者を変更
        /// </summary>
        /// <param name="before">グループ・作者（変更前）</param>
        /// <param name="after">グループ・作者（変更後）</param>
        /// <param name="category">分類</param>
        /// <returns>成功：0、失敗：-1</returns>
        public int UpdateAuthor(string before, string after, string category)
        {
            if (after == "")
            {
                return -1;
            }
            
            int ret = ErrorCode.SUCCESS;

            try
            {
                // Parameter order after, category, before matches SET, then the category and
                // author conditions, so only that author within that one category is renamed.
                System.Data.OleDb.OleDbCommand cmd = this.CreateCommand("UPDATE [titles] SET [author]=? WHERE [category]=? AND author=?", after, category, before);
                int n = cmd.ExecuteNonQuery();

                if (n == 0)
                {
                    ret = -1;
                }
            }
            catch (System.Data.OleDb.OleDbException ex)
            {
                this.ErrorMessage = ex.Message;

                ret = -1;
            }

            return ret;
        }

        /// <summary>
        /// 情報を登録
        /// </summary>
        /// <param name="n">タイトル番号</param>
        /// <param name="v">情報</param>
        /// <param name="append">追記する場合 True</param>
        /// <returns>成功：0、失敗：-1</returns>
        public int UpdateInfo(int n, string v, bool append)
        {
            // 戻り値
            int ret = ErrorCode.SUCCESS;

            try
            {
                string s = "";

                if (append)
                {
                    // Appending first reads the current info of title n with command1, then writes
                    // the joined text back through a separate parameterised command.
                    this.command1.CommandText = "SELECT [info] FROM [titles] WHERE [n]=" + n.ToString();
                    // The old text and v are joined by a CRLF: old "a" plus v "b" stores "a\r\nb";
                    // with no matching title the scalar is null and the later update affects no
                    // row, giving -1.
                    s = (string)command1.ExecuteScalar() + "\r\n" + v;
                }
                else
                {
                    s = v;
                }

                // n is an int, so concatenating it needs no quoting, while the text itself goes in
                // as a parameter.
                System.Data.OleDb.OleDbCommand cmd = this.CreateCommand("UPDATE [titles] SET [info]=? WHERE [n]=" + n.ToString(), s);

                int nRow = cmd.ExecuteNonQuery();

                if (nRow == 0)
                {
                    ret = -1;
                }
            }
            catch (System.Data.OleDb.OleDbException ex)
            {
                this.ErrorMessage = ex.Message;

                ret = -1;
            }

            return ret;
        }

        /// <summary>
        /// 情報を登録（追記する場合は引数に true を追加）
        /// </summary>
        /// <param name="n">タイトル番号</param>
        /// <param name="v">情報</param>
        /// <returns>成功：0、失敗：-1</returns>
        public int UpdateInfo(int n, string v)
        {
            // Replaces the info rather than appending to it.
            return UpdateInfo(n, v, false);
        }

        /// <summary>
        /// ツリーを移動
        /// </summary>
        /// <param name="cat_Before">分類（変更前）</param>
        /// <param name="author">グループ・作者</param>
        /// <param name="cat_After">分類（変更後）</param>
        /// <returns>成功：0、失敗：-1</returns>
        public int MoveNodes(string cat_Before, string author, string cat_After)
        {
            // 戻り値
            int ret = ErrorCode.SUCCESS;

            try
            {
                // Moves every title of one author from cat_Before to cat_After, leaving that
                // author's titles in other categories alone.
                System.Data.OleDb.OleDbCommand cmd = this.CreateCommand("UPDATE titles SET category=? WHERE category=? AND author=?;", cat_After, cat_Before, author);

                int n = cmd.ExecuteNonQuery();

                if (n == 0)
                {
                    ret = -1;
                }
            }
            catch (System.Data.OleDb.OleDbException ex)
            {
                this.ErrorMessage = ex.Message;

                ret = -1;
            }

            return ret;
        }

        /// <summary>
        /// タイトルを削除
        /// </summary>
        /// <param name="n">タイトル番号</param>
        /// <returns>成功：0、失敗：-1</returns>
        public int Delete(int n)
        {
            // 戻り値
            int ret = ErrorCode.SUCCESS;

            try
            {
                // The integer key is written straight into the SQL text; -1 follows when no title
                // has that key.
                command1.CommandText = "DELETE FROM [titles] WHERE n = " + n.ToString();

                int nRow = command1.ExecuteNonQuery();
                
                if (nRow == 0)
                {
                    ret = -1;
                }
            }
            catch (System.Data.OleDb.OleDbException ex)
            {
                ret = -1;
                ErrorMessage = ex.Message;
            }

            return ret;

        }

        /// <summary>
        /// カテゴリーまたは著者を指定して削除
        /// </summary>
        /// <param name="category">カテゴリー</param>
        /// <param name="author">著者（null の場合はカテゴリーのみで削除）</param>
        /// <returns>成功：0、失敗：-1</returns>
        public int Delete(string category, string author)
        {
            // 戻り値
            int ret = ErrorCode.SUCCESS;

            try
            {
                System.Data.OleDb.OleDbCommand cmd;

                // A null author removes every title in the category; any other value, even an
                // empty string, must also match author.
                if (author == null)
                {
                    cmd = this.CreateCommand("DELETE FROM [titles] WHERE category = ?", category);
                }
                else
                {
                    cmd = this.CreateCommand("DELETE FROM [titles] WHERE category = ? AND author = ?", category, author);
                }

                int n = cmd.ExecuteNonQuery();

                if (n == 0)
                {
                    ret = -1;
                }
            }
            catch (System.Data.OleDb.OleDbException ex)
            {
                ret = -1;
                ErrorMessage = ex.Message;
            }

            return ret;

        }

        /// <summary>
        /// 古いタイトルを削除
        /// </summary>
        /// <param name="tstamp">タイムスタンプ</param>
        /// <returns>成功：0、失敗：-1</returns>
        public int DeleteTimeStamp(int tstamp)
        {
            int ret = ErrorCode.SUCCESS;

            try
            {
                // Strictly less than: with tstamp built like GetTimeStamp, titles stamped on that
                // day itself are kept.
                command1.CommandText = "DELETE FROM [titles] WHERE [tstamp] < " + tstamp.ToString();

                int n = command1.ExecuteNonQuery();
                
                // -1 here means nothing was older than tstamp, not necessarily an error.
                if (n == 0)
                {
                    ret = -1;
                }
            }
            catch (System.Data.OleDb.OleDbException ex)
            {
                ret = -1;

                this.ErrorMessage = ex.Message;
            }

            return ret;
        }
        
        /// <summary>
        /// 検索
        /// </summary>
        /// <param name="criteria">検索対象</param>
        /// <returns>結果</returns>
        public System.Data.DataTable Query(string criteria)
        {
            System.Data.DataTable ret = new System.Data.DataTable();

            ret.Columns.Add("主キー", typeof(int));
            ret.Columns.Add("タイトル", typeof(string));
            ret.Columns.Add("パス", typeof(string));
            ret.Columns.Add("サムネイル", typeof(string));
            ret.Columns.Add("グループ・作者", typeof(string));
            ret.Columns.Add("分類", typeof(string));
            ret.Columns.Add("情報", typeof(string));
            ret.Columns.Add("オブジェクト区分", typeof(int));
            ret.Columns.Add("タグ", typeof(int));
            ret.Columns.Add("タイムスタンプ", typeof(int));

            System.Data.OleDb.OleDbDataReader reader = null;
            
            try
            {
                // criteria is appended verbatim after WHERE and may carry its own ORDER BY, as
                // GetContents does; quoting any text in it is the caller's job.
                this.command1.CommandText = "SELECT * FROM [titles] WHERE " + criteria;
                
                reader = this.command1.ExecuteReader();

                while (reader.Read())
                {
                    System.Data.DataRow drow = ret.NewRow();

                    // Columns are read by position 0 to 9, matching the order n, caption, path,
                    // image, author, category, info, type, tag, tstamp used by InsertCommand; a
                    // NULL text column throws in GetString and lands in the catch.
                    drow[0] = reader.GetInt32(0);
                    drow[1] = reader.GetString(1);
                    drow[2] = reader.GetString(2);
                    drow[3] = reader.GetString(3);
                    drow[4] = reader.GetString(4);
                    drow[5] = reader.GetString(5);
                    drow[6] = reader.GetString(6);
                    drow[7] = reader.GetInt32(7);
                    drow[8] = reader.GetInt32(8);
                    drow[9] = reader.GetInt32(9);
                    ret.Rows.Add(drow);
                }
            }
            catch (System.Exception ex)
            {
                this.ErrorMessage = ex.Message;
                // On any error the whole table is dropped and null is returned, even if some rows
                // had already been read.
                ret = null;
            }
            finally
            {
                if (reader != null)
                {
                    // Closing the reader frees command1 and the connection for the next statement,
                    // on success and on failure.
                    reader.Close();
                }
            }

            return ret;
        }

        /// <summary>
        /// 次の主キーを取得し、主キージェネレータを次に進める
        /// </summary>
        /// <returns>次の主キー、失敗：-1</returns>
        public int GetNumber()
        {
            int ret = -1;
            System.Data.OleDb.OleDbDataReader reader = null;

            try
            {
                this.command1.CommandText = "SELECT n FROM pknumber";
                
                reader = this.command1.ExecuteReader();
                
                // An empty pknumber table returns -1 without writing anything.
                if (reader.Read())
                {
                    ret = reader.GetInt32(0);
                    // The reader is closed before command1 is reused for the UPDATE, and set to
                    // null so the finally block does not close it twice.
                    reader.Close();
                    reader = null;
                    // The stored counter reads 57, so 57 is returned and 58 is written for the
                    // next caller.
                    this.command1.CommandText = "UPDATE pknumber SET n=" + (ret + 1);
                    this.command1.ExecuteNonQuery();
                }
            }
            catch (System.Data.OleDb.OleDbException ex)
            {
                this.ErrorMessage = ex.Message;
            }
            finally
            {
                if (reader != null)
                {
                    reader.Close();
                }
            }

            return ret;
        }


        /// <summary>
        /// pknumber テーブルの主キージェネレータの値を調べて、必要なら主キージェネレータを進めて現在値を返す
        /// </summary>
        /// <returns>現在値</returns>
        public int CheckNumber()
        {
            // No try block here: database errors propagate to the caller instead of going into
            // ErrorMessage.
            this.command1.CommandText = "SELECT max(n) FROM titles";
            object max = this.command1.ExecuteScalar();   // NULL while titles is empty
            int n = max is int ? (int)max : 0;
            this.command1.CommandText = "SELECT n FROM pknumber";
            int n2 = (int)this.command1.ExecuteScalar();
            
            // If max(n) is 120 and pknumber holds 100, the counter jumps to 121 and 121 is
            // returned; a counter of 150 stays 150 because it is already above every key.
            if (n2 <= n)
            {
                n2 = n + 1;
                this.command1.CommandText = "UPDATE pknumber SET n=" + n2;
                this.command1.ExecuteNonQuery();
            }

            return n2;
        }

        /// <summary>
        /// 分類を取得
        /// </summary>
        /// <returns>分類</returns>
        public string[] GetCategories()
        {
            System.Collections.Generic.List<string> ls = new System.Collections.Generic.List<string>();

            try
            {
                this.command1.CommandText = "SELECT DISTINCT category FROM titles";
                System.Data.OleDb.OleDbDataReader rd = this.command1.ExecuteReader();

                while (rd.Read())
                {
                    string s = rd.GetString(0);
                    // Each distinct category appears once, in the order the provider returns them.
                    ls.Add(s);
                }

                rd.Close();
            }
            catch (System.Data.OleDb.OleDbException ex)
            {
                // On error the categories read so far, possibly none, are still returned, so an
                // empty array can mean an empty table or a failure.
                this.ErrorMessage = ex.Message;
            }

            return ls.ToArray();
        }

        /// <summary>
        /// グループ・作者を取得
        /// </summary>
        /// <returns>グループ・作者</returns>
        public string[] GetAuthors(string cat)
        {
            System.Collections.Generic.List<string> ls = new System.Collections.Generic.List<string>();

            try
            {
                // Only authors that have at least one title in category cat are listed; a null cat
                // is sent as an empty string.
                System.Data.OleDb.OleDbCommand cmd = this.CreateCommand("SELECT DISTINCT author FROM titles WHERE category=?", cat);
                System.Data.OleDb.OleDbDataReader rd = cmd.ExecuteReader();

                while (rd.Read())
                {
                    string s = rd.GetString(0);
                    ls.Add(s);
                }

                rd.Close();
            }
            catch (System.Data.OleDb.OleDbException ex)
            {
                this.ErrorMessage = ex.Message;
            }

            return ls.ToArray();
        }

        /// <summary>
        /// グループ・作者を取得
        /// </summary>
        /// <returns>グループ・作者</returns>
        public string[] GetAuthors()
        {
            System.Collections.Generic.List<string> ls = new System.Collections.Generic.List<string>();

            try
            {
                // Authors from all categories, each listed once even if used in several
                // categories.
                this.command1.CommandText = "SELECT DISTINCT author FROM titles";
                System.Data.OleDb.OleDbDataReader rd = this.command1.ExecuteReader();

                while (rd.Read())
                {
                    string s = rd.GetString(0);
                    ls.Add(s);
                }

                rd.Close();
            }
            catch (System.Data.OleDb.OleDbException ex)
            {
                this.ErrorMessage = ex.Message;
            }

            return ls.ToArray();
        }

        /// <summary>
        /// オブジェクト区分を取得
        /// </summary>
        /// <returns>オブジェクト区分</returns>
        public string[] GetTypes()
        {
            System.Collections.Generic.List<string> ls = new System.Collections.Generic.List<string>();

            try
            {
                this.command1.CommandText = "SELECT * FROM types";
                System.Data.OleDb.OleDbDataReader rd = this.command1.ExecuteReader();

                while (rd.Read())
                {
                    int n = rd.GetInt32(0);
                    string s = rd.GetString(1);
                    // Each entry joins the name from column 1 and the number from column 0 as
                    // "name,number", e.g. "Movie,3", so callers must split at the last comma.
                    ls.Add(s + "," + n.ToString());
                }

                rd.Close();
            }
            catch (System.Data.OleDb.OleDbException ex)
            {
                this.ErrorMessage = ex.Message;
            }

            return ls.ToArray();
        }

        /// <summary>
        /// 分類が cat でグループ・作者が author のタイトルを取得
        /// </summary>
        /// <param name="cat">分類</param>
        /// <param name="author">グループ・作者</param>
        /// <returns>結果</returns>
        public System.Data.DataTable GetContents(string cat, string author)
        {
            // クエリ文字列
            string qry = "category='" + cat.Replace("'", "''") + "' and author='" + author.Replace("'", "''") + "' ORDER BY [n]";

            // 戻り値
            System.Data.DataTable ret = null;

            try
            {
                // The criteria doubles quotes in cat and author and sorts by key; Query already
                // catches its own errors and returns null, while a null cat or author throws in
                // Replace before this try.
                ret = this.Query(qry);
            }
            catch (System.Exception ex)
            {
                this.ErrorMessage = ex.Message;
            }

            return ret;
        }

        /// <summary>
        /// 任意の SQL コマンドを実行
        /// </summary>
        /// <param name="cmdText">SQL コマンド</param>
        /// <returns>成功：0、失敗：-1</returns>
        public int Execute(string cmdText)
        {
            // 戻り値
            int ret = ErrorCode.SUCCESS;

            try
            {
                // Runs any statement through command1 and reports only the affected row count, not
                // query results.
                this.command1.CommandText = cmdText;
                int n = command1.ExecuteNonQuery();

                // A statement that affects no rows is reported as -1 even when it ran without
                // error.
                if (n == 0)
                {
                    ret = -1;
                }
            }
            catch (System.Data.OleDb.OleDbException ex)
            {
                this.ErrorMessage = ex.Message;

                ret = -1;
            }

            return ret;
        }

   
        /// <summary>
        /// 複数項目を複製
        /// </summary>
        /// <param name="cat">分類</param>
        /// <param name="aut">グループ・作者</param>
        /// <param name="pkFrom">開始主キー</param>
        /// <param name="pkTo">終了主キー</param>
        /// <returns>複製された件数、失敗：-1</returns>
        public int DuplicateBatch(string cat, string aut, int pkFrom, int pkTo)
        {
            int ret = 0;

            try
            {
                // BETWEEN includes both ends, so pkFrom 10 and pkTo 12 selects keys 10, 11 and 12
                // where they exist; a null table means Query failed.
                System.Data.DataTable tab = Query("n BETWEEN " + pkFrom.ToString() + " AND " + pkTo.ToString());
                if (tab == null)
                {
                    return -1;
                }

                foreach (System.Data.DataRow drow in tab.Rows)
                {
                    // Every copy gets a fresh key from pknumber; this reuses command1, which is
                    // safe because Query has already closed its reader.
                    int pk = GetNumber();
                    // type, tag and tstamp are written as numbers from the source row, so a copy
                    // keeps the original's timestamp rather than today's.
                    string text = "insert into titles values(" + pk.ToString() + ",?,?,?,?,?,?," +
                                  ((int)drow[7]).ToString() + "," + ((int)drow[8]).ToString() + "," + ((int)drow[9]).ToString() + ");";

                    // Caption, path, image and info are copied, while author and category are
                    // replaced by aut and cat, in the table's column order.
                    System.Data.OleDb.OleDbCommand cmd = this.CreateCommand(text, (string)drow[1], (string)drow[2], (string)drow[3],
                                       aut, cat, (string)drow[6]);
                    // Sums the rows inserted, so three source rows normally return 3.
                    ret += cmd.ExecuteNonQuery();
                }
            }
            catch (System.Data.OleDb.OleDbException ex)
            {
                // Any error returns -1 even if some copies were already inserted; those rows stay
                // in the table.
                ret = -1;
                this.ErrorMessage = ex.Message;
            }

            return ret;
        }

        /// <summary>
        /// データベースを開いているかどうか
        /// </summary>
        public bool Opened
        {
            get
            {
                // Reads conn1.State directly, so it is false before Open and after an Open that
                // failed.
                return (conn1.State == System.Data.ConnectionState.Open);
            }
        }

        /// <summary>
        /// ファイルパスまたはサムネイルのパスを置換
        /// </summary>
        /// <param name="data">置換情報</param>
        /// <returns>成功：True</returns>
        public bool ModifyFilePath(DialogModifyPath.ModifyItem data)
        {
            bool ret = true;

            try 
	        {
                System.Data.DataSet ds = new System.Data.DataSet();
                System.Data.OleDb.OleDbDataAdapter da = new System.Data.OleDb.OleDbDataAdapter();
                // Only the key, path and image of titles in this category and author are loaded,
                // to be rewritten one by one.
                da.SelectCommand = this.CreateCommand("SELECT [n],[path],[image] FROM [titles] WHERE [category]=? AND [author]=?", data.Category, data.Author);
                // Fill opens the connection itself if it is closed and closes it again afterwards;
                // if it is already open it stays open.
                da.Fill(ds);

                foreach (System.Data.DataRow drow in ds.Tables[0].Rows)
                {
                    string column = "[path]";
                    string path = drow[1].ToString();

                    // Thumbnail switches both the value read and the column written from path to
                    // image.
                    if (data.Thumbnail)
                    {
                        // A title without a thumbnail is treated as an empty path, so it only
                        // changes if OldPath can match inside an empty string, which Replace does
                        // not allow.
                        if (drow[2] is System.DBNull)
                        {
                            path = "";
                        }
                        else
                        {
                            path = drow[2].ToString();
                        }

                        column = "[image]";
                    }

                    // Replace changes every occurrence, not just a leading prefix: with OldPath
                    // C:\old and NewPath D:\new, C:\old\a.exe becomes D:\new\a.exe; an empty or
                    // null OldPath throws and the method returns false.
                    path = path.Replace(data.OldPath, data.NewPath);
                    // Every selected row is written back, including rows where nothing was
                    // replaced; the key is taken from column 0 of the loaded row.
                    System.Data.OleDb.OleDbCommand cmd = this.CreateCommand("UPDATE [titles] SET " + column + "=? WHERE n=" + drow[0], path);
                    cmd.ExecuteNonQuery();
                }
	        }
	        catch (System.Exception ex)
	        {
                this.ErrorMessage = ex.Message;
                // Updates made before the error remain in the database.
                ret = false;
	        }

            return ret;
        }
    }
}
