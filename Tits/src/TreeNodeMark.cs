/*
 * Keeps the icon index chosen for each group node, keyed "category/group" as Add and Remove build
 * it. The constructor loads the saved lines if the file exists, and changes reach disk only when
 * Save rewrites every entry.
 */
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;

namespace Tits
{
	/// <summary>
	/// グループのノードに選んだアイコン（キー "分類/グループ" → imageList1 の番号）。
	/// Resources.NodeMarks に「キー タブ 番号」の行で保存する
	/// </summary>
	public class TreeNodeMark : Dictionary<string, int>
	{
		private static string FilePath
		{
			get { return Application.UserAppDataPath + "\\" + Properties.Resources.NodeMarks; }
		}

		public TreeNodeMark()
		{
			if (!File.Exists(FilePath)) return;
			foreach (string line in File.ReadAllLines(FilePath))
			{
				// The last tab splits key from number, so a key that holds a tab still loads. A
				// line with no tab, an empty key or a non-numeric tail is skipped, and a repeated
				// key keeps its last value.
				int tab = line.LastIndexOf('\t');
				int index;
				if (tab > 0 && int.TryParse(line.Substring(tab + 1), out index))
				{
					this[line.Substring(0, tab)] = index;
				}
			}
		}

		public void Add(string category, string author, int index)
		{
			this[category + "/" + author] = index;
		}

		public void Remove(string category, string author)
		{
			Remove(category + "/" + author);
		}

		public void Save()
		{
			List<string> lines = new List<string>();
			foreach (KeyValuePair<string, int> mark in this)
			{
				lines.Add(mark.Key + "\t" + mark.Value);
			}
			File.WriteAllLines(FilePath, lines.ToArray());
		}
	}
}
