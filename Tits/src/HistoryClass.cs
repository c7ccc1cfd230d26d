/*
 * Keeps entries newest first by inserting at index 0, and saves the whole list as one XML array of
 * HistoryItem. Load replaces the list with the file's contents, leaving it empty if the file is
 * missing or unreadable. Save overwrites the file.
 */
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;
using System.Xml.Serialization;

namespace Tits
{
	/// <summary>
	/// 開いた項目の履歴（新しい順）。Resources.ViewHistory に保存する
	/// </summary>
	public class HistoryClass
	{
		/// <summary> 履歴の項目 </summary>
		public class HistoryItem
		{
			/// <summary>
			/// These public fields are what XmlSerializer writes and reads.
			/// </summary>
			public string caption;
			public string author;
			public string category;
			public string path;
			public string info;
		}

		/// <summary>
		/// No size limit is kept; every Add grows the list.
		/// </summary>
		public List<HistoryItem> Items = new List<HistoryItem>();

		private static string FilePath
		{
			get { return Application.UserAppDataPath + "\\" + Properties.Resources.ViewHistory; }
		}

		/// <summary>
		/// 先頭に追加する
		/// </summary>
		public void Add(string caption, string author, string category, string path, string info)
		{
			Items.Insert(0, new HistoryItem { caption = caption, author = author, category = category, path = path, info = info });
		}

		public void Load()
		{
			Items.Clear();
			if (!File.Exists(FilePath)) return;
			try
			{
				using (StreamReader reader = File.OpenText(FilePath))
				{
					Items.AddRange((HistoryItem[])new XmlSerializer(typeof(HistoryItem[])).Deserialize(reader));
				}
			}
			catch (System.Exception)
			{
			}
		}

		public void Save()
		{
			// Unlike Load, errors here are not caught and reach the caller.
			using (StreamWriter writer = File.CreateText(FilePath))
			{
				new XmlSerializer(typeof(HistoryItem[])).Serialize(writer, Items.ToArray());
			}
		}
	}
}
