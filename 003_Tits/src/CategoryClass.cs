using System.Data;
using System.Data.OleDb;

namespace Tits
{
	/// <summary>
	/// categories テーブル（列 category）
	/// </summary>
	public class CategoryClass : TableClass
	{
		public CategoryClass() : base("categories")
		{
		}
	}

	/// <summary>
	/// types テーブル（列 code, info）
	/// </summary>
	public class TypesClass : TableClass
	{
		public TypesClass() : base("types")
		{
		}
	}

	/// <summary>
	/// Document.titles の接続で読んだテーブルの全行。Save で編集した行をテーブルに書き戻す
	/// </summary>
	public class TableClass
	{
		private readonly string name;
		public DataTable Table;

		public DataRowCollection Rows
		{
			get { return Table.Rows; }
		}

		protected TableClass(string name)
		{
			this.name = name;
			DataSet ds = new DataSet();
			new OleDbDataAdapter(new OleDbCommand("SELECT * FROM [" + name + "]", Document.titles.CommandObject.Connection)).Fill(ds);
			Table = ds.Tables[0];
		}

		/// <summary>
		/// テーブルの内容を Rows（削除した行を除く）で置き換える
		/// </summary>
		public void Save()
		{
			OleDbConnection conn = Document.titles.CommandObject.Connection;
			new OleDbCommand("DELETE FROM [" + name + "]", conn).ExecuteNonQuery();
			string marks = "?" + new string(',', Table.Columns.Count - 1).Replace(",", ",?");
			foreach (DataRow row in Table.Rows)
			{
				if (row.RowState == DataRowState.Deleted) continue;
				OleDbCommand cmd = new OleDbCommand("INSERT INTO [" + name + "] VALUES(" + marks + ")", conn);
				foreach (object v in row.ItemArray)
				{
					cmd.Parameters.AddWithValue("?", v);
				}
				cmd.ExecuteNonQuery();
			}
			Table.AcceptChanges();
		}
	}
}
