/*
 * Builds HTML as text. HtmlPage appends lines to a buffer, and CSS and HtmlTable produce fragments
 * that a caller adds to it. A full page needs XHtmlStart, Begin, Header, Body, the content and
 * then End, in that order, since Header leaves head open for Body to close. Text and attributes go
 * into the markup exactly as given.
 */
using System.Text;

namespace TitsHttp
{
    //HTMLページを組み立てるクラス
    public class HtmlPage
    {
        /// <summary>
        /// The buffer is protected so that subclasses can read or extend the page.
        /// </summary>
        protected StringBuilder content = new StringBuilder();

        public void Clear()
        {
            // Setting the length to zero empties the buffer so it can be reused for the next page.
            content.Length = 0;
        }

        public void XHtmlStart(string enc)
        {
            // The declaration names the encoding, which should match the one passed to Header.
            add2("<?xml version=\"1.0\" encoding=\"" + enc + "\"?>");
            add2("<!DOCTYPE html PUBLIC \"-//W3C//DTD XHTML 1.0 Transitional//EN\" \"http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd\">");
        }

        public void Begin()
        {
            add2("<html xmlns=\"http://www.w3.org/1999/xhtml\">");
        }

        //<head>を開く(Body()で閉じる)
        public void Header(string title, string enc)
        {
            add2("<head>");
            add2("<meta http-equiv=\"Content-Type\" content=\"text/html; charset=" + enc + "\" />");
            addTag("title", title);
        }

        public void Body()
        {
            add2("</head>");
            add2("<body>");
        }

        public void End()
        {
            add2("</body>");
            add2("</html>");
        }

        public void add(string str)
        {
            content.Append(str);
        }

        //改行付きで追加
        public void add2(string str)
        {
            content.Append(str).Append("\r\n");
        }

        /// <summary>
        /// The tag is written self-closing, as in br.
        /// </summary>
        public void addTag(string tag)
        {
            add2("<" + tag + " />");
        }

        public void addTag(string tag, string text)
        {
            add2("<" + tag + ">" + text + "</" + tag + ">");
        }

        public void CrLf()
        {
            content.Append("\r\n");
        }
    }//class HtmlPage

    //スタイルシート
    public class CSS
    {
        private StringBuilder content = new StringBuilder();

        public void Begin()
        {
            content.Append("<style type=\"text/css\">\r\n");
        }

        public void add(string selector, string property, string value)
        {
            // Each call writes one rule with one property, so several properties of a selector
            // take several calls.
            content.Append(selector + " { " + property + ": " + value + "; }\r\n");
        }

        public void End()
        {
            content.Append("</style>\r\n");
        }

        public override string ToString()
        {
            return content.ToString();
        }
    }//class CSS

    //リンク
    public class HRef
    {
        private string url;
        private string text;
        private bool newWindow;     //新しいウィンドウで開く

        public HRef(string url, string text, bool newWindow)
        {
            this.url = url;
            this.text = text;
            this.newWindow = newWindow;
        }

        public override string ToString()
        {
            // The target attribute is added only when a new window is asked for.
            return "<a href=\"" + url + "\"" + (newWindow ? " target=\"_blank\"" : "") + ">" + text + "</a>";
        }
    }//class HRef

    //表
    public class HtmlTable
    {
        private StringBuilder content = new StringBuilder();

        public void Begin(string attributes)
        {
            // The attributes go inside the opening tag as written, for example border="1".
            content.Append("<table " + attributes + ">\r\n");
        }

        public void addHeadLine(string[] items)
        {
            addLine("th", items);
        }

        public void addRow(string[] items)
        {
            addLine("td", items);
        }

        private void addLine(string tag, string[] items)
        {
            content.Append("<tr>");
            foreach (string item in items)
            {
                // Each item becomes one cell, so the number of cells equals the array length.
                content.Append("<" + tag + ">" + item + "</" + tag + ">");
            }
            content.Append("</tr>\r\n");
        }

        public void End()
        {
            content.Append("</table>\r\n");
        }

        public override string ToString()
        {
            return content.ToString();
        }
    }//class HtmlTable
}//namespace TitsHttp
