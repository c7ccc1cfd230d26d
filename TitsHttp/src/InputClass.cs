/*
 * Turns one HttpListenerRequest into a RequestType and a ReqString, which HttpClass.work uses to
 * dispatch the request. The constructor tests the raw URL against patterns in a fixed order (root,
 * HTML, image, "/?" number, ".cmd" command, cgi-bin script) and keeps the first match. Where the
 * request type serves files, it also builds the path from HomeDirectory. GetQueryContent later
 * returns the POST body or the text after '?' for the command handlers.
 */
using System;
using System.Text;
using System.Net;
using System.IO;


namespace TitsHttp
{
    public class InputClass
    {
        public RequestType ReqType { get; set; }

        //リクエストの文字列
        public string ReqString = "";

        private HttpListenerRequest Request;
        private string MyAddress;
        private string HomeDirectory;

        public InputClass(HttpListenerRequest req, int port, string homeDir)
        {
            Request = req;          //リクエスト全体を保持
            
            HomeDirectory = homeDir;

            // UserHostAddress is compared with "::1:" plus the port, and any loopback remote
            // address also passes.
            MyAddress = "::1:" + port.ToString();
            // A request that fails the check returns before any assignment, leaving ReqType at its
            // default Html and ReqString empty.
            string addr = Request.UserHostAddress;

            //同一マシーン以外からのデータ要求は受け付けない
            if (addr != MyAddress && !IPAddress.IsLoopback(Request.RemoteEndPoint.Address)) return;

            // The order of the tests matters: a URL such as "/list.cmd?x.html" matches the HTML
            // test before the command test.
            if (Request.RawUrl == @"/")
            {
                //ブラウザのアドレス欄に「http://localhost:8888/」を入力した場合
                ReqType = RequestType.Html;

                if (HomeDirectory == "")
                {
                    ReqString = "index.html";
                }
                else
                {
                    ReqString = HomeDirectory + @"\" + "index.html";
                }
            }
            else if (Request.RawUrl.IndexOf(@".htm") > 0 | Request.RawUrl.IndexOf(@".html") > 0)
            {
                ReqType = RequestType.Html;
                if (HomeDirectory == "")
                {
                    // "/a/b.html" becomes "\a\b.html"; the checks on ".htm" and ".html" use a
                    // non-short-circuit '|', so both are always evaluated.
                    ReqString = Request.RawUrl.Replace(@"/", @"\");
                }
                else
                {
                    ReqString = HomeDirectory + @"\" + Request.RawUrl.Replace(@"/", @"\");
                }

            }
            else if (Request.RawUrl.IndexOf(@".jpg") > 0 | Request.RawUrl.IndexOf(@".png") > 0 | Request.RawUrl.IndexOf(@".gif") > 0 | Request.RawUrl.IndexOf(@"favicon.ico") > 0)
            {
                ReqType = RequestType.Image;
                if (HomeDirectory == "")
                {
                    ReqString = Request.RawUrl.Replace(@"/", @"\");
                }
                else
                {
                    ReqString = HomeDirectory + @"\" + Request.RawUrl.Replace(@"/", @"\");
                }
            }

            //X0.10.09
            //処理できないファイルを処理するように改良
            else if (Request.RawUrl.IndexOf(@"/?") == 0)
            {
                //先頭が「/?」の場合は、objnoによるファイル要求
                ReqType = RequestType.File;
                // "/?42" becomes "?42"; work strips the '?' before parsing the object number.
                ReqString = Request.RawUrl.Substring(1);
            }

            //X1.01.09
            //url を次のように決定して処理。
            //画面
            //　　http://localhost:8088/index.html　　ホーム画面
            //　　http://localhost:8088/query.html    検索ページ(App)
            //  　http://localhost:8088/image.html    グループのサムネイルを表示(App)
            else if (Request.RawUrl.IndexOf(@"/") == 0 && Request.RawUrl.IndexOf(@".cmd") > 0)
            {
                //.cmdを含む文字列はコマンド処理する
                ReqType = RequestType.Command;
                // "/query.cmd?x" becomes "query.cmd?x", which DoCommand splits at ".cmd".
                ReqString = Request.RawUrl.Substring(1);
            }

            //X1.02.00
            //CGI の処理のときは、次のようなUrlが来る
            //http://localhost:8088/cgi-bin/hello-out.cgi?hello+kityy@
            //http://localhost:8088/cgi-bin/hello-out.cgi
            //http://localhost:8088/cgi-bin/nihongo-out.cgi
            //http://localhost:8088/cgi-bin/hello-out.pl
            //http://localhost:8088/cgi-bin/nihongo-out.pl
            else if (Request.RawUrl.IndexOf(@"/cgi-bin/") == 0)
            {
                if (Request.RawUrl.IndexOf(@".cgi") > 0 || Request.RawUrl.IndexOf(@".exe") > 0)
                {
                    //.cgiまたは.exeを含む文字列はCGIのコマンドとして処理
                    ReqType = RequestType.CGI;
                    // RawUrl starts with '/', so no separator is added. A home directory of
                    // "C:\web" gives "C:\web\cgi-bin\hello-out.cgi?hello+kityy@", and DoCGI splits
                    // the query off later.
                    ReqString = HomeDirectory + Request.RawUrl.Replace('/', Path.DirectorySeparatorChar);
                }
                else
                {
                    //無処理
                    ReqType = RequestType.Error;
                }
            }
            else
            {

                //無処理
                ReqType = RequestType.Error;
            }
        }//InputClass(HttpListenerRequest req, int port, string homeDir)

        public string GetQueryContent()
        {
            string request = "";
            // POST is matched in any case and its body is read with the request's declared
            // encoding. GET must match exactly, and "/list.cmd?cat=Old_Films" gives
            // "cat=Old_Films". Any other method returns an empty string.
            if (Request.HttpMethod.ToUpper() == "POST")
            {
                //POSTで提出したとき
                Stream stream = Request.InputStream;
                System.Text.Encoding enc = Request.ContentEncoding;
                StreamReader reader = new StreamReader(stream, enc);
                request = reader.ReadToEnd();
            }

            else if (Request.HttpMethod == "GET")
            {
                //GETで提出したとき
                //http://localhost:8088/list.cmd?cat=Old_Films
                if (Request.RawUrl.IndexOf("?") >= 0)
                    request = Request.RawUrl.Substring(Request.RawUrl.IndexOf("?") + 1);
            }

            return request;
        }

        //リクエストの種類 
        public enum RequestType
        {
            /// <summary>
            /// This is the first value, so it is also the default left on requests that fail the
            /// same-host check.
            /// </summary>
            Html,               //Htmlファイルを開く
            Image,              //画像ファイルを開く
            File,               //objnoによるファイルを開くローカルPCのファイル

            Command,            // オブジェクト objno
            CGI,                //C:\PerlScript；CGIでソフトを起動する

            /// <summary>
            /// Assigned to URLs that match no pattern, and to cgi-bin URLs without .cgi or .exe;
            /// work answers these with the ErrorPage.
            /// </summary>
            Error,              //無処理
        }

    }//class InputClass
}//namespace TitsHttp
