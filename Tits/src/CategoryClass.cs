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
	/// Document.titles の接続で読んだテーブルの全行
	/// </summary>
	public class TableClass
	{
		public DataRowCollection Rows;

		protected TableClass(string name)
		{
			DataSet ds = new DataSet();
			new OleDbDataAdapter(new OleDbCommand("SELECT * FROM [" + name + "]", Document.titles.CommandObject.Connection)).Fill(ds);
			Rows = ds.Tables[0].Rows;
		}
	}
}
