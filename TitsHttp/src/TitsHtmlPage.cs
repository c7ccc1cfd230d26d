/*
 * Builds the XHTML pages of the catalogue browser from TitsDb data. Every public method empties
 * the inherited buffer with Clear, writes the header, the same small stylesheet and the body, then
 * returns the buffer's text, so one instance can build only one page at a time. Pages link to each
 * other through command URLs such as groups.cmd, list.cmd, open.cmd, object.cmd and image.cmd.
 * Their argument is either a primary key or Base64 of a string encoded with Encoding.Default, so
 * whatever reads them must decode with that same encoding. Navigation runs from categories to
 * groups to objects, and from there to a directory listing, an image viewer, a text view, an
 * opened file or a redirect.
 */
using System;
using System.Data;
using System.Diagnostics;
using System.IO;
using System.Text;
using System.Windows.Forms;

namespace TitsHttp
{
	/// <summary>
	/// Each Show method follows the same order: Clear, XHtmlStart, Begin, Header, stylesheet, Body,
	/// content, End. The stylesheet has to go in before Body so that it lands in the page head.
	/// </summary>
	public class TitsHtmlPage : HtmlPage
	{
		/// <summary>
		/// Every page reads its data through this database object; it is either created here or
		/// shared by the caller.
		/// </summary>
		private TitsDb titsDb;

		/// <summary>
		/// Opens its own TitsDb, for callers that have none to share.
		/// </summary>
		public TitsHtmlPage() : base() {
			titsDb = new TitsDb();
		}

		/// <summary>
		/// Reuses the caller's database object, so several pages can share one connection setup.
		/// </summary>
		public TitsHtmlPage(TitsDb db) : base() {
			titsDb = db;
		}       

		/// <summary>
		/// Runs titsDb.Query with the criteria and values and renders the rows as a six-column
		/// table under the title. An empty result or any exception is turned into a message and a
		/// back link instead of a table.
		/// </summary>
		public string QueryTitles(string criteria, string title, params object[] values)
		{
			base.Clear ();

			base.XHtmlStart ("UTF-8");
			base.Begin ();
			base.Header (title, "UTF-8");
			
			CSS ss = new CSS();
			ss.Begin ();
			ss.add ("td", "font-size", "smaller");
			ss.add ("th", "background-color", "#e8e8ff");
			ss.add ("h1", "color", "navy");
			ss.End (); 
			add (ss.ToString ());
			
			Body ();

            addTag("h1", title);
			CrLf();

			// Any failure from the query or from rendering is caught below and shown on the page.
			// The finally block still closes the document, so the caller always gets a complete
			// page.
			try {

                DataTable table = titsDb.Query(criteria, values);

                if (table.Rows.Count == 0)
                {
					addTag ("hr");
					addTag ("p", "クエリー結果が空です。" + "\r\n");

					addTag ("p", new HRef ("javascript:history.back()", "もどる", false).ToString());
                }
                else
                {
				addTag ("p", new HRef ("javascript:history.back()", "もどる", false).ToString());

                add("<p>");

                HtmlTable ht = new HtmlTable();
                ht.Begin("border=\"1\"");

                ht.addHeadLine( TableHeader() );

                // One six-slot array is refilled for each row, matching the six headings from
                // TableHeader.
                string[] result = new string[6];

                // The columns are taken out of order to fit the headings. The key row[0] becomes
                // an open.cmd link, then row[1] and row[2] follow, then row[5] goes under the
                // category heading, row[4] under the group heading and row[6] under the info
                // heading.
                foreach (DataRow row in table.Rows)
                {
					result[0] = new HRef("open.cmd?" + row[0].ToString(), row[0].ToString(), false).ToString();
                    result[1] = row[1].ToString();
                    result[2] = row[2].ToString();
                    result[3] = row[5].ToString();
                    result[4] = row[4].ToString();
                    result[5] = row[6].ToString();

                    ht.addRow( result );
                }

                ht.End();

                add(ht.ToString());

                add("</p>\r\n");   

				addTag ("p", "　");
				addTag ("p", "　");
				addTag ("p", "　");
				addTag ("p", "　");
				addTag ("p", "　");
				addTag ("p", "　");
				addTag ("p", "　");
                }
				
            }    
			catch (Exception e) { 
				addTag ("hr");
				addTag ("p", "例外を検出。" + e.Message);

				addTag ("p", new HRef ("javascript:history.back()", "もどる", false).ToString());

			}
			finally {
			
				End();
			}
			
			// content is the inherited buffer that the calls above have filled.
			return content.ToString();
		}

		/// <summary>
		/// Returns the column headings in the order QueryTitles fills its cells: key, title, path,
		/// category, group, info.
		/// </summary>
		public string[] TableHeader()
		{
			string[] header = new string[6];
            header[0] = "主キー";
            header[1] = "タイトル";
            header[2] = "パス";
            header[3] = "分類";
            header[4] = "グループ";
            header[5] = "情報";

            return header;
		}

        /// <summary>
        /// Shows one title's image by its key. The back link is groups.cmd with the Base64
        /// category, and the image source is image.cmd with the bare key rather than a Base64 path.
        /// </summary>
        public string ShowImagePage(string title, int pk) { 
            base.Clear();

            base.XHtmlStart("UTF-8");
            base.Begin();
            base.Header(title, "UTF-8");

            CSS ss = new CSS();
            ss.Begin();
            ss.add("td", "font-size", "smaller");
            ss.add("th", "background-color", "#e8e8ff");
            ss.add("h1", "color", "navy");
            ss.End();
            add(ss.ToString());

            Body();

            addTag("h1", title);
            add("<p>");

			// The category is Base64-encoded so that it passes through the query string whatever
			// characters it holds.
			string cat = titsDb.GetCategory(pk);
			byte[] baCat = Encoding.Default.GetBytes(cat);
			string strCat = Convert.ToBase64String(baCat);

            add(new HRef("groups.cmd?" + strCat, "もどる", false).ToString());
            add("&nbsp;");
			add(new HRef("/index.html", "ホーム", false).ToString());
            add("</p>");

            CrLf();

			add("<img src=\"");
			add( "image.cmd?" + pk.ToString());
			add("\" />\r\n");
			addTag ("p", "&nbsp;");
			addTag ("p", "&nbsp;");
			addTag ("p", "&nbsp;");
			addTag ("p", "&nbsp;");
			addTag ("p", "&nbsp;");
			
            End(); 
         
            return content.ToString();

        }
        /// <summary>
        /// Shows one file of a directory title and links to the first, previous and next files. b64
        /// decodes to "f=&lt;path&gt;&amp;pk=&lt;key&gt;", the same form ShowDirectory writes.
        /// </summary>
        public string ShowImagePage(string title, string b64)
        {
            base.Clear();

            base.XHtmlStart("UTF-8");
            base.Begin();
            base.Header(title, "UTF-8");

            CSS ss = new CSS();
            ss.Begin();
            ss.add("td", "font-size", "smaller");
            ss.add("th", "background-color", "#e8e8ff");
            ss.add("h1", "color", "navy");
            ss.End();
            add(ss.ToString());

            Body();

            addTag("h1", title);
            add("<p>");

			add(new HRef("/index.html", "ホーム", false).ToString());
            add("&nbsp;");

            byte[] bytes = Convert.FromBase64String(b64);
            string decString = Encoding.Default.GetString(bytes);

            // The split is made only at an "&" followed by "pk=", so a path that holds "&" or "="
            // stays whole. For example "f=/d/plain/x&y=z.jpg&pk=5" gives "f=/d/plain/x&y=z.jpg"
            // and "pk=5". If there is no "&pk=", pairs has one element and pairs[1] throws.
            string[] pairs = System.Text.RegularExpressions.Regex.Split(decString, "&(?=pk=)");
            // The split limit of 2 keeps any later "=" inside the path, so the value above stays
            // "/d/plain/x&y=z.jpg".
            string[] fPair = pairs[0].Split(new char[] { '=' }, 2);
            string[] pkPair = pairs[1].Split('=');

            string path = fPair[1];
            string pk = pkPair[1];

            string strDir = Path.GetDirectoryName(path);

            int pkNum;
            // The file is shown only when the key parses and the file's folder is the folder
            // stored for that key. Otherwise the method throws before it reads any directory.
            if (!int.TryParse(pk, out pkNum) || !IsSameDirectory(strDir, titsDb.GetPath(pkNum)))
            {
                throw new UnauthorizedAccessException(path);
            }

            string[] f = Directory.GetFiles(strDir);

            int i = 0;
            string p = "";
            string n = "";

            // Neighbours come from the order Directory.GetFiles returns. The match is an exact
            // string comparison, so path has to be spelled the way GetFiles spells it. At the
            // first or last file, p or n stays empty and that link is left out.
            for (; i < f.Length; ++i)
            {
                if (f[i] == path)
                {
                    if (i > 0) p = f[i - 1];
                    if (i < f.Length - 1) n = f[i + 1];
                }
            }

            // The navigation arguments are rebuilt in the same "f=...&pk=..." form, so each link
            // passes the directory check again when it is followed.
            bytes = Encoding.Default.GetBytes("f=" + f[0] + "&pk=" + pk);
            string first = Convert.ToBase64String(bytes);
            bytes = Encoding.Default.GetBytes("f=" + p + "&pk=" + pk);
            string prev = Convert.ToBase64String(bytes);
            bytes = Encoding.Default.GetBytes("f=" + n + "&pk=" + pk);
            string next = Convert.ToBase64String(bytes);

            add(new HRef("open.cmd?" + pk, "もどる", false).ToString());

            if (f.Length > 0)
            {
                add(new HRef("object.cmd?" + first, "先頭の画像", false).ToString());
            }

            add("&nbsp;");

            if (p != "")
            {
                add(new HRef("object.cmd?" + prev, "前の画像", false).ToString());
            }

            add("&nbsp;");

            if (n != "")
            {
                add(new HRef("object.cmd?" + next, "次の画像", false).ToString());
            }
            add2("</p>");

            CrLf();
           
			// The image source is Base64 of the bare path, without the key, which is the same form
			// ShowDirectory uses for thumbnails.
			bytes = Encoding.Default.GetBytes (path);
			string encodedPath = Convert.ToBase64String (bytes);
			
			add("<img src=\"");
			add( "image.cmd?" + encodedPath);
			add("\" />\r\n");
			addTag ("p", "&nbsp;");
			addTag ("p", "&nbsp;");
			addTag ("p", "&nbsp;");
			addTag ("p", "&nbsp;");
			addTag ("p", "&nbsp;");

            End();

            return content.ToString();

        }
        //要求やファイルから来た文字列をHTMLの本文として書く
        private static string HtmlText(string text)
        {
            // "&" is replaced first so that the entities made afterwards are not escaped again.
            // For example, "<b> & z" becomes "&lt;b&gt; &amp; z". Quotes are left unchanged, so
            // the result is fit for element text only.
            return text.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;");
        }
        /// <summary>
        /// Compares two folders after making them absolute and trimming trailing separators,
        /// ignoring case. "/d/imgs/" and "/d/imgs/../imgs" both come out as "/d/imgs". A null or
        /// empty folder on either side counts as different.
        /// </summary>
        private static bool IsSameDirectory(string dir, string baseDir)
        {
            if (string.IsNullOrEmpty(dir) || string.IsNullOrEmpty(baseDir)) return false;
            string a = Path.GetFullPath(dir).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar);
            string b = Path.GetFullPath(baseDir).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar);
            return string.Equals(a, b, StringComparison.OrdinalIgnoreCase);
        }
        /// <summary>
        /// Shows a text file's whole contents, read as Shift_JIS and escaped, inside a pre block.
        /// There is no catch here, so a missing path or a read error propagates to the caller with
        /// the page only half written.
        /// </summary>
        public string ShowTextFile(string title, int pk)
        {
            base.Clear();

            base.XHtmlStart("UTF-8");
            base.Begin();
            base.Header(title, "UTF-8");

            CSS ss = new CSS();
            ss.Begin();
            ss.add("td", "font-size", "smaller");
            ss.add("th", "background-color", "#e8e8ff");
            ss.add("h1", "color", "navy");
            ss.End();
            add(ss.ToString());

            Body();                     

            addTag("h1", title);
            add("<p>");

			string cat = titsDb.GetCategory(pk);
			byte[] baCat = Encoding.Default.GetBytes(cat);
			string strCat = Convert.ToBase64String(baCat);

            add(new HRef("groups.cmd?" + strCat, "もどる", false).ToString());
            add("&nbsp;");
			add(new HRef("/index.html", "ホーム", false).ToString());
            add("</p>");

            CrLf();
                     
			add2 ("<table>");

			add2 ("<tr><td bgcolor=\"#f8e8ff\"><pre>");

				string path = titsDb.GetPath(pk);
				using (StreamReader reader = new StreamReader(path, System.Text.Encoding.GetEncoding("Shift_JIS"))) {
				
					string str = reader.ReadToEnd();
					str = HtmlText(str);
					
					add(str);	
					reader.Close();
				}
			
			add2 ("</pre></td></tr>");
		
			add2 ("</table>");
						
			addTag ("p", "&nbsp;");
			addTag ("p", "&nbsp;");
			addTag ("p", "&nbsp;");
			addTag ("p", "&nbsp;");
			addTag ("p", "&nbsp;");
			
            End();
            return content.ToString();
        }
        /// <summary>
        /// Hands the stored path to the shell to open with its associated program and reports the
        /// path on the page. Dispose only releases the Process object; it does not stop the started
        /// program.
        /// </summary>
        public string ShowHtmlFile(string title, int pk)
        {
            base.Clear();
            base.XHtmlStart("UTF-8");
            base.Begin();
            base.Header(title, "UTF-8");

            CSS ss = new CSS();
            ss.Begin();
            ss.add("td", "font-size", "smaller");
            ss.add("th", "background-color", "#e8e8ff");
            ss.add("h1", "color", "navy");
            ss.End();
            add(ss.ToString());

            Body();

            addTag("h1", title);
            add("<p>");

			string cat = titsDb.GetCategory(pk);
			byte[] baCat = Encoding.Default.GetBytes (cat);
			string strCat = Convert.ToBase64String (baCat);
			
            add(new HRef("groups.cmd?" + strCat, "もどる", false).ToString());
            add("&nbsp;");
			add(new HRef("/index.html", "ホーム", false).ToString());
            add("</p>");

            CrLf();

            // Failures, such as a missing file or no program to open it with, become a message on
            // the page rather than an exception.
            try { 
		
				string path = titsDb.GetPath(pk);

				Process p = new Process();

				p.StartInfo.FileName = path;
				p.StartInfo.UseShellExecute = true;
				
				p.Start();					
				p.Dispose();

				addTag("p", path + "を開きました。");
				
            }
            catch (Exception e) { 
                addTag("p", "例外を検出。" + e.Message);
            }


			addTag ("p", "&nbsp;");
			addTag ("p", "&nbsp;");
			addTag ("p", "&nbsp;");
			addTag ("p", "&nbsp;");
			addTag ("p", "&nbsp;");
			
            End();
            return content.ToString();
        }

	    /// <summary>
	    /// Lists every category as a groups.cmd link carrying the Base64 of its name. A null result
	    /// from QueryCategories is reported as an empty database table.
	    /// </summary>
	    public string ShowCategories()
		{
            base.Clear();
            base.XHtmlStart("UTF-8");
            base.Begin();
            base.Header("TITS分類", "UTF-8");

            CSS ss = new CSS();
            ss.Begin();
            ss.add("td", "font-size", "smaller");
            ss.add("th", "background-color", "#e8e8ff");
            ss.add("h1", "color", "navy");
            ss.End();
            add(ss.ToString());

            Body();

            addTag("h1", "分類一覧");
            add("<p>");

			add(new HRef("/index.html", "ホーム", false).ToString());
			
            add("</p>");

            CrLf();

            string[] categories = titsDb.QueryCategories ();       

			if (categories == null) {
				addTag ("p", "分類が存在しません。データベース･テーブルが空の可能性があります。");

			} else {
			
	            add2("<ul>");   

	            foreach (string cat in categories)
	            {   
					byte[] bytes = System.Text.Encoding.Default.GetBytes ( cat );
					string strCat = Convert.ToBase64String (bytes);
				
					string str = new HRef("groups.cmd?" + strCat, cat, false).ToString();	
					
					addTag ("li", str);
	            }

	            add2("</ul>");

            } 


			addTag ("p", "&nbsp;");
			addTag ("p", "&nbsp;");
			addTag ("p", "&nbsp;");
			addTag ("p", "&nbsp;");
			addTag ("p", "&nbsp;");
			
            End();
		
			return content.ToString();
			
		}

		/// <summary>
		/// Lists the groups of one category. Each link is list.cmd carrying Base64 of a string that
		/// joins the category and group names. The heading text goes through HtmlText, because cat
		/// comes from the request.
		/// </summary>
		public string ShowGroups(string cat)
		{
            base.Clear();
            base.XHtmlStart("UTF-8");
            base.Begin();
            base.Header(HtmlText(cat + "一覧"), "UTF-8");

            CSS ss = new CSS();
            ss.Begin();
            ss.add("td", "font-size", "smaller");
            ss.add("th", "background-color", "#e8e8ff");
            ss.add("h1", "color", "navy");
            ss.End();
            add(ss.ToString());

            Body();

            addTag("h1", HtmlText(cat + "一覧"));
            add("<p>");

            add(new HRef("index.cmd", "もどる", false).ToString());
            add("&nbsp;");
			add(new HRef("/index.html", "ホーム", false).ToString());
			
            add("</p>");

            CrLf();

            string[] group = titsDb.QueryGroups (cat);       

			if (group == null) {
				addTag ("p", "グループが存在しません。");

			} else {
			
	            add2("<ul>");   

	            foreach (string g in group)
	            {   
					string s = "cat=" + cat + "& g=" + g;
					byte[] bytes = System.Text.Encoding.Default.GetBytes (s);
					string strCat = Convert.ToBase64String(bytes);
				
					string str = new HRef("list.cmd?" + strCat, g, false).ToString();	
					
					addTag ("li", str);
	            }

	            add2("</ul>");

            } 


			addTag ("p", "&nbsp;");
			addTag ("p", "&nbsp;");
			addTag ("p", "&nbsp;");
			addTag ("p", "&nbsp;");
			addTag ("p", "&nbsp;");
			
            End();
		
			return content.ToString();
			
		}

		/// <summary>
		/// Lists the titles of one group as open.cmd links labelled with row[1]. A null table and
		/// an empty table both give the "no objects" message.
		/// </summary>
		public string ShowObjects(string cat, string g)
		{		
            base.Clear();

            base.XHtmlStart("UTF-8");
            base.Begin();
            base.Header(HtmlText(cat + " / " + g + "一覧"), "UTF-8");

            CSS ss = new CSS();
            ss.Begin();
            ss.add("td", "font-size", "smaller");
            ss.add("th", "background-color", "#e8e8ff");
            ss.add("h1", "color", "navy");
            ss.End();
            add(ss.ToString());

            Body();

            addTag("h1", HtmlText(cat + " / " + g + "一覧"));
            add("<p>");

			byte[] ba = System.Text.Encoding.Default.GetBytes (cat);
			string strCat = Convert.ToBase64String (ba);

            add(new HRef("groups.cmd?" + strCat, "もどる", false).ToString());
			add("&nbsp;");
			add(new HRef("/index.html", "ホーム", false).ToString());
			
            add("</p>");

            CrLf();

			DataTable table = titsDb.QueryObject (cat, g);
			
			if (table == null || table.Rows.Count == 0) {
			
				addTag ("p", "オブジェクトが存在しません。");

			} else {

	            add2("<ul>");   

	            foreach (DataRow row in table.Rows)
	            {   
					string s = new HRef("open.cmd?" + row[0].ToString(), row[1].ToString(), false).ToString();
					addTag ("li", s);
										
					CrLf();
	            }

	            add2("</ul>");

            } // -else- 


			addTag ("p", "&nbsp;");
			addTag ("p", "&nbsp;");
			addTag ("p", "&nbsp;");
			addTag ("p", "&nbsp;");
			addTag ("p", "&nbsp;");
			
            End();

            return content.ToString();
        }
 
		public string ShowDirectory(int pk)
		{
			string path = titsDb.GetPath (pk);
			string title = titsDb.GetTitle (pk);
			
            base.Clear();

            base.XHtmlStart("UTF-8");
            base.Begin();
            base.Header(title, "UTF-8");

            CSS ss = new CSS();
            ss.Begin();
            ss.add("td", "font-size", "smaller");
            ss.add("th", "background-color", "#e8e8ff");
            ss.add("h1", "color", "navy");
            ss.End();
            add(ss.ToString());

            Body();

            addTag("h1", title + "の内容");
            add("<p>");

			string cat = titsDb.GetCategory (pk);
			// GetAuthor provides the group half of the back link, so it returns to the same
			// list.cmd page that ShowObjects' links come from.
			string group = titsDb.GetAuthor (pk);
			
			string c = "cat=" + cat + "&g=" + group;
			
			byte[] ba = System.Text.Encoding.Default.GetBytes (c);
			string strCat = Convert.ToBase64String (ba);

            add(new HRef("list.cmd?" + strCat, "もどる", false).ToString());
			add("&nbsp;");
			add(new HRef("/index.html", "ホーム", false).ToString());
			
            add("</p>");

            CrLf();
			
			// A "thumb" subfolder switches the page to a thumbnail grid; without one, the files
			// are shown as a plain list of names.
			bool thumb = Directory.Exists (path + "\\thumb");
			
			string[] f = Directory.GetFiles (path);
			
			if (thumb) {
			
				add2("<table>");

				int i = 0;
				
				foreach ( string p in f) {		
				                                                                                   
					// Grid rows are eight cells wide. With 10 files, i reaches 8 and closes the
					// first row, then restarts at 0. The last two cells leave i at 2, and the
					// check after the loop closes that row.
					if (i == 0) {
						add ("<tr>");
					}

					add ("<td>");
					
					string filename = Path.GetFileName (p);
					string parent = Path.GetDirectoryName(p);

					ba = System.Text.Encoding.Default.GetBytes ("f=" + p + "&pk=" + pk.ToString());
					string img = Convert.ToBase64String (ba);
								
					string thumbImg = null;
					string thumbPath = parent + "\\thumb\\" + filename;
					
					// A file with no thumbnail of the same name gets image.cmd?0 instead of a
					// Base64 path.
					if (File.Exists (thumbPath)) {
						
						ba = System.Text.Encoding.Default.GetBytes (thumbPath);
						string encodedThumb = Convert.ToBase64String (ba);
						
						thumbImg = "<img src=\"image.cmd?" + encodedThumb + "\" border=\"1\" />"; 
					} else {
						thumbImg = "<img src=\"image.cmd?0" + "\" border=\"1\" />";
					}
					
					
					HRef a = new HRef ("object.cmd?" + img, thumbImg, false); 

					add2 (a.ToString () + "</td>");   
					
					i++;
					
					if (i == 8) {
						i = 0;
						add2 ("</tr>");
					}
				} // -foreach-
				
				if (i > 0) {
					add2 ("</tr>");
				}

				add2 ("</table>");
			
			} else {

				add ("<ul>");
				
				foreach (string p in f) {
				
					string filename = Path.GetFileName (p);
					
					ba = System.Text.Encoding.Default.GetBytes ("f=" + p + "&pk=" + pk.ToString());
					string img = Convert.ToBase64String (ba);
					
					HRef a = new HRef ("object.cmd?" + img, filename, false); 

					addTag ("li", a.ToString());						    					
					CrLf();
				} // -foreach-	
				
				add2 ("</ul>");
			} // -else-
						
			addTag ("p", "&nbsp;");
			addTag ("p", "&nbsp;");
			addTag ("p", "&nbsp;");
			addTag ("p", "&nbsp;");
			addTag ("p", "&nbsp;");
			
            End();

            return content.ToString();
		}

		/// <summary>
		/// Shows version, connection string, port and home directory in a table. Port and home are
		/// whatever the caller passes; only the connection string comes from titsDb.
		/// </summary>
		public string ShowConfig(int port, string home)
		{
            base.Clear();

            base.XHtmlStart("UTF-8");
            base.Begin();
            base.Header("TITS HTTP構成情報", "UTF-8");

            CSS ss = new CSS();
            ss.Begin();
            ss.add("td", "font-size", "smaller");
            ss.add("th", "background-color", "#e8e8ff");
            ss.add("h1", "color", "navy");
            ss.End();
            add(ss.ToString());

            Body();

            addTag("h1", "TITS HTTP構成情報");
            // This home link is relative, not "/index.html" as on the other pages, so it resolves
            // against the current URL's folder.
            HRef href = new HRef("index.html", "ホーム", false);
			addTag ("p", href.ToString());

            add("<p>");

            add2("<table border=\"1\" width=\"80%\">");

            add2("<tr><th>項目</th><th>値</th></tr>");

            add("<tr>");
            addTag ("td", "バージョン");
            addTag ("td", System.Windows.Forms.Application.ProductVersion);
            add2("</tr>");

            add("<tr>");
            addTag ("td", "データベース接続文字列");
            addTag ("td", titsDb.ConnString);
            add2("</tr>");

            add("<tr>");
            addTag ("td", "ポート番号");
            addTag ("td", port.ToString());
            add2("</tr>");

            add("<tr>");
            addTag ("td", "ホームディレクトリ");
            addTag ("td", home);
            add2("</tr>");

            add("<tr>");
            addTag ("td", "文字コード");
            addTag ("td", "utf-8 (固定)");
            add2("</tr>");

            add2("</table></p>");
			
			addTag ("p", "&nbsp;");
			addTag ("p", "&nbsp;");
			addTag ("p", "&nbsp;");
			addTag ("p", "&nbsp;");
			addTag ("p", "&nbsp;");

            End();

            return content.ToString();
		}

		/// <summary>
		/// Sends the browser on to the stored path: a zero-second meta refresh in the head, with a
		/// link in the body for browsers that do not follow it.
		/// </summary>
		public string ReDirect(int pk)
		{
			string path = titsDb.GetPath (pk);
			string title = titsDb.GetTitle (pk);
			
            base.Clear();

            base.XHtmlStart("UTF-8");
            base.Begin();
            base.Header(title, "UTF-8");

			// The meta tag has to go before Body so that it lands in the head. The path is
			// inserted into the attribute exactly as stored.
			add2 ("<meta http-equiv=\"refresh\" content=\"0;URL=" + path + "\" />");
			
            CSS ss = new CSS();
            ss.Begin();
            ss.add("td", "font-size", "smaller");
            ss.add("th", "background-color", "#e8e8ff");
            ss.add("h1", "color", "navy");
            ss.End();
            add(ss.ToString());

            Body();

            addTag("h1", "他のページへジャンプ");
            add("<p>");

			add (new HRef ("/index.html", "ホーム", false).ToString ());
			
            add("</p>");

            CrLf();
			
			HRef a = new HRef (path, "自動的にジャンプしないときは、ここをクリックしてください。", true);

			addTag ("p", a.ToString ());
			
            End();

            return content.ToString();
		}

	}
	
}
