/*
 * Runs a small local HTTP server on HttpListener. Open starts a background thread whose loop
 * repeatedly begins an asynchronous context request and blocks on its wait handle, while work
 * handles each request in the callback. work builds an InputClass to classify the URL, then serves
 * embedded pages, files from disk, pages built by TitsHtmlPage from TitsDb records, or the output
 * of a CGI process. Close sets the stop flag, closes the listener to release the wait, joins the
 * thread and closes the database. Status messages go to OnNotify subscribers, and files the server
 * cannot show go to OnUnknownFile subscribers.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.IO;
using System.Threading;
using System.Net;
using System.Net.Sockets;
using System.Diagnostics;
using System.Windows.Forms;

namespace TitsHttp
{
    //http://codezine.jp/a/article.aspx?aid=297

    //HTTPサーバークラス 
    public class HttpClass
    {
        /// <summary>
        /// Backing delegate for OnNotify, invoked only through showStatus and null while nobody
        /// subscribes.
        /// </summary>
        private NotifyStatus onNotify;
        /// <summary>
        /// Called with a file path the server cannot render itself; its bool result chooses between
        /// the OpenFile page and the ErrorPage.
        /// </summary>
        private NotifyUnknownFile onUnknownFile;

        /// <summary>
        /// The Synchronized accessors lock on this instance, so handlers added or removed from
        /// different threads do not interleave.
        /// </summary>
        public event NotifyStatus OnNotify
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add { onNotify += value; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove { onNotify -= value; }
        }

        public event NotifyUnknownFile OnUnknownFile
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add { onUnknownFile += value; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove { onUnknownFile -= value; }
        }

        /// <summary>
        /// Set true by Open and false by Close; loop reads it to decide whether an exception counts
        /// as an abnormal stop worth reporting.
        /// </summary>
        public bool Opened { set; get; }
        public bool TestMode { set; get; }
        /// <summary>
        /// When true, DoOpen skips its built-in image, HTML, text and directory views and goes
        /// straight to the redirect or OnUnknownFile path.
        /// </summary>
        public bool AlwaysUseShell { set; get; }

        private HttpListener listener;     //リスナのインスタンス
        /// <summary>
        /// Holds the pending BeginGetContext result; Close treats a non-null value as proof that
        /// loop is running, and loop resets it to null on every exit path.
        /// </summary>
        private IAsyncResult result;        //BeginGetContext()で非同期待ちを行うためのResponse
        private Thread thread;              //スレッド
        private Mutex mutex;                //X0.10.08 排他処理用
        /// <summary>
        /// Passed to InputClass for the same-host check and shown by DoConfig; the listener itself
        /// binds only to the prefix added in the constructor.
        /// </summary>
        public int Port = 8088;
        /// <summary>
        /// Empty means pages come from embedded resources; otherwise files are served from under
        /// this directory.
        /// </summary>
        public string HomeDirectory = "";
        /// <summary>
        /// One Process object is reused for every CGI request; DoCGI is synchronized so only one
        /// request configures and starts it at a time.
        /// </summary>
        private Process cgi = new Process();

        /// <summary>
        /// Incremented once per callback and used only to number status lines.
        /// </summary>
        private int requestNo;
        /// <summary>
        /// Set by Close and tested by loop only after a wait returns, which is why Close must also
        /// close the listener to wake that wait.
        /// </summary>
        private bool stopFlag = false;

        private TitsDb titsDb;
        /// <summary>
        /// Holds the request string of the latest CGI call so GetInterpreter and the argument split
        /// in DoCGI see the same value.
        /// </summary>
        private string cgiCommand;

        //コンストラクタ
        public HttpClass()
        {
            //X1.02.00:Widnows XPで使えるようにXP SP2以上をチェックすること 
            if (!HttpListener.IsSupported)
            {
                // Thrown before any listener or database is created, so nothing is left open on an
                // unsupported system.
                throw new Exception("このWindowsではHttpListenerはサポートされていません(Windows Xp SP2以上が必要です)。");
            }

            Opened = false;
            TestMode = false;
            AlwaysUseShell = false;

            //リスナの準備
            listener = new HttpListener();
            // The parameterless constructor always binds to localhost:8088, which matches the
            // default Port value.
            listener.Prefixes.Add("http://localhost:8088/");
            mutex = new Mutex();

            titsDb = new TitsDb();
            // A false result aborts construction with an exception, so callers never get a server
            // without a working database.
            if (!titsDb.Open())
            {
                throw new Exception("データベースを開くことができません。");
            }

        }//HttpClass()

        //コンストラクタ
        public HttpClass(string prefix, int port, string homeDir)
        {
            Opened = false;
            TestMode = false;
            AlwaysUseShell = false;

            //X1.02.00:Widnows XPで使えるようにXP SP2以上をチェックすること 
            if (!HttpListener.IsSupported)
            {
                throw new Exception("このWindowsではHttpListenerはサポートされていません(Windows Xp SP2以上が必要です)。");
            }

            //リスナの準備
            listener = new HttpListener();
            listener.Prefixes.Add(prefix);
            // Port is stored apart from the prefix and is not compared with it.
            Port = port;
            HomeDirectory = homeDir;

            titsDb = new TitsDb();
            if (!titsDb.Open())
            {
                throw new Exception("データベースを開くことができません。");
            }
        }//HttpClass(string prefix)

        //リスナを開く 
        public void Open()
        {
            // Reported before the thread starts, so this message always comes ahead of the first
            // "waiting for request" status from loop.
            showStatus(this.getNow() + ": 開始しました。");

            //フラグ初期化
            stopFlag = false;
            
            //スレッドを作って開始
            thread = new Thread(new ThreadStart(this.loop));
            // listener.Start runs on the new thread inside loop's try block, so a failure to bind
            // is reported through OnNotify rather than thrown to Open's caller.
            thread.Start();

            Opened = true;

        }//Open()

        //リスナを閉じる 
        public void Close()
        {
            // result becomes non-null only after loop has started waiting, so calling Close before
            // Open, or a second time, does nothing.
            if (result != null)
            {
                //スレッド処理停止フラグ
                stopFlag = true;

                //待機解除 
                listener.Close();
                // Closing the listener completes the pending accept, which wakes loop's WaitOne
                // and runs work, which then returns early because IsListening is false.
                result = null;

                //リスナ停止を通知 
                showStatus(this.getNow() + ": 停止しました。");

                // Cleared before Join so that exceptions raised inside loop while the listener
                // shuts down are treated as expected and not reported as an abnormal stop.
                Opened = false;

                //スレッドの終了を待つ（リスナを閉じたので待機は解ける。Abortでは通知の途中で止まり、次の開始が応答しなくなる）
                thread.Join();

                // The database is closed only after the loop thread has ended.
                titsDb.Close();
            }
        }//Close()

        //非同期作業を実現 
        private void loop()
        {
            // Each pass begins one asynchronous accept and blocks until it completes, so only one
            // accept is outstanding at a time. The stop flag is checked after every wake-up, and
            // the do/while form means at least one accept is always issued.
            try
            {
                //リスナ起動 
                listener.Start();

                //ループで待機と停止を反復 
                do
                {
                    //リクエスト待機を通知 
                    showStatus(this.getNow() + ": 要求待ち");

                    //コンテキストを非同期で作成 
                    result = listener.BeginGetContext(new AsyncCallback(this.work), listener);

                    //待機 
                    result.AsyncWaitHandle.WaitOne();

                    //リクエスト受付を通知 
                    showStatus(this.getNow() + ": 受付");
                } while (stopFlag == false);

                //リスナを閉じる 
                listener.Close();

                //リスナ停止を通知 
                showStatus(this.getNow() + ": 停止");
                // Cleared on normal exit so a later Close sees no running loop.
                result = null;
            }
            catch (Exception excep)
            {
                //リスナが開いている状態で異常が生じたときのみ停止を通知する(Requestでも非同期のため停止時例外になる)
                if (Opened)
                {
                    // When Close has already cleared Opened, the exception comes from closing the
                    // listener and is not reported.
                    showStatus(this.getNow() + ": 異常停止 (" + excep.Message + ")");
                }
                // Cleared on the error path too, so Close does not try to stop a loop that has
                // already died.
                result = null;
            }

        }//loop()

        //データ待ち受けのコールバック
        public void work(IAsyncResult result)
        {
            // Runs on a thread-pool callback; the number only labels this request's status line.
            requestNo++;
            string msg = this.getNow() + ": " + requestNo + ": ";

            //非同期で作られたリスナインスタンス
            HttpListener listener = result.AsyncState as HttpListener;

            //受け取る態勢が整っていないときはリターン
            if (listener == null)
            {
                // AsyncState is the listener that loop passes to BeginGetContext, so this branch
                // is reached only if the callback receives some other state object.
                msg += "[エラー] リスナがnullです。";
                showStatus(msg);
                return;
            }

            // After Close has closed the listener, the callback still fires; returning here avoids
            // calling EndGetContext on a closed listener.
            if (listener.IsListening == false)
            {
                return;
            }

            //リクエストを受け取るためのコンテキストを取得 
            var context = listener.EndGetContext(result);

            //リクエストをInputクラスで解釈 
            var request = context.Request;

            //レスポンスを返すのに必要な情報をInputクラスで準備する
            HttpListenerResponse response = context.Response;

            // InputClass sets ReqType and ReqString from the raw URL; for a request from another
            // host it leaves ReqType at its default Html and ReqString empty.
            InputClass input = new InputClass(request, Port, HomeDirectory);
            // FileOutput writes either a text resource or a file from disk into this response.
            FileOutput output = new FileOutput(response);

            switch (input.ReqType)
            {
                // Without a home directory, only the root and index.html map to the home page and
                // \query.html maps to the query page; InputClass has already turned slashes into
                // backslashes, so "/query.html" arrives as "\query.html". Anything else gets the
                // ErrorPage.
                case InputClass.RequestType.Html:
                    if (HomeDirectory == "")
                    {
                        if (input.ReqString == "" || input.ReqString == "index.html" || input.ReqString == "\\index.html")
                        {
                            output.OutputText(Properties.Resources.HomePage);
                        }
                        else if (input.ReqString == "\\query.html")
                        {
                            output.OutputText(Properties.Resources.QueryPage);
                        }
                        else
                        {
                            output.OutputText(Properties.Resources.ErrorPage);
                        }
                    }
                    else
                    {
                        // With a home directory, ReqString is already a full path built by
                        // InputClass; the empty case falls back to index.html.
                        if (input.ReqString == "")
                        {
                            input.ReqString = "index.html";
                        }
                        output.OutputBinary(input.ReqString);
                    }
                    break;

                case InputClass.RequestType.Image:
                    // ReqString is the backslash path built by InputClass; when there is no home
                    // directory it is relative, such as \logo.png.
                    output.OutputBinary(input.ReqString);
                    break;

                case InputClass.RequestType.File:
                    //ReqStringに、ファイル番号(objno)が入っているので、それを検索してパスを得る
                    int objno = -1;
                    // For "/?42" InputClass stores "?42", so Substring(1) drops the '?' and yields
                    // object number 42; a non-numeric value writes no response body here.
                    if (int.TryParse(input.ReqString.Substring(1), out objno))
                    {
                        string path = titsDb.GetPath(objno);
                        // Only .jpg, .png and .gif records are streamed directly; other paths go
                        // to the OnUnknownFile handler, if one exists.
                        if (IsImageFile(path))
                        {
                            output.OutputBinary(path);
                        }
                        else if (onUnknownFile!=null)
                        {
                            // A true result means the handler dealt with the file itself, and the
                            // browser gets the OpenFile page instead of content.
                            if (onUnknownFile(path))
                            {
                                SendText(response, Properties.Resources.OpenFile);
                            }
                            else
                            {
                                SendText(response, Properties.Resources.ErrorPage);
                            }

                        }

                    }
                    break;

                case InputClass.RequestType.Command:
                    // DoCommand writes its own response for every command, including unknown ones.
                    DoCommand(input, response);
                    break;

                case InputClass.RequestType.CGI:
                    // DoCGI runs the script named in ReqString and writes its standard output as
                    // the body.
                    DoCGI(input, response);
                    break;

                default:
                    // Used for Error requests, which are URLs that match none of InputClass's
                    // patterns.
                    SendText(response, Properties.Resources.ErrorPage);
                    break;
            }
            msg += request.Url.ToString();
            showStatus(msg);
        }//work(IAsyncResult result)

        private void SendText(HttpListenerResponse response, string text)
        {
            // Content-Length is the UTF-8 byte count, not the character count; a Japanese
            // character adds 3 bytes. Closing the output stream ends the response.
            var buffer = Encoding.UTF8.GetBytes(text);
            response.ContentLength64 = buffer.Length;

            var output = response.OutputStream;
            output.Write(buffer, 0, buffer.Length);
            output.Close();
            
        }//SendText()

        public string getNow()
        {
            // Short date and time in the current culture, used as the prefix of every status line.
            return DateTime.Now.ToShortDateString() + " " + DateTime.Now.ToShortTimeString();
        }//getNow()

        //状態表示通知
        private void showStatus(string msg)
        {
            // Without a subscriber, status messages are dropped.
            if (onNotify != null) onNotify(msg);
        }//showStatus(string msg)

        //拡張子による判定
        //- ファイルの形式はMIMEで決まるらしいが、
        //- スクリプトで許可する拡張子は制限したいので独自の判定をする
        private bool IsImageFile(string path)
        {
            // Null and empty checks come before GetExtension. The comparison runs on the
            // lower-cased extension, so "A.JPG" is an image but ".jpeg" is not.
            if (path == null) return false;
            if (path == "") return false;

            string extension = System.IO.Path.GetExtension(path).ToLower();

            if (extension == ".jpg") return true;
            if (extension == ".png") return true;
            if (extension == ".gif") return true;

            return false;

        }//IsImageFile(string path)

        /// <summary>
        /// Same extension test as IsImageFile; it selects files that DoOpen shows as text pages.
        /// </summary>
        private bool IsTextFile(string path)
        {
            if (path == null) return false;
            if (path == "") return false;

            string extension = System.IO.Path.GetExtension(path).ToLower();


            //X0.10.09
            //.txtファイル、csvファイルを追加
            //参照:http://msdn.microsoft.com/ja-jp/library/system.io.fileinfo.extension.aspx
            if (extension == ".txt") return true;
            if (extension == ".csv") return true;

            if (extension == ".xml") return true;

            //X1.01.03
            //Cソースコードを追加
            if (extension == ".c") return true;
            if (extension == ".h") return true;
            if (extension == ".cpp") return true;
            if (extension == ".cs") return true;
            if (extension == ".vb") return true;

            return false;

        }//IsTextFile(string path)

        /// <summary>
        /// Selects files that DoOpen shows through ShowHtmlFile; both .htm and .html match, in any
        /// case.
        /// </summary>
        private bool IsHtmlFile(string path)
        {
            if (path == null) return false;
            if (path == "") return false;

            string extension = System.IO.Path.GetExtension(path).ToLower();

            if (extension == ".html") return true;
            if (extension == ".htm") return true;

            return false;

        }//IsHtmlFile(string path)


        //ポートが使われているかどうかをチェックする
        public static bool IsPortOccupied(int port)
        {
            // A successful TCP connect to localhost means something is already listening on the
            // port. Any exception, such as a refused connection, leaves the flag false, and the
            // client is closed on both paths.
            TcpClient tcpClient = new TcpClient();
            bool flag = false;

            try
            {
                tcpClient.Connect("localhost", port);
                flag = tcpClient.Connected;
                tcpClient.Close();
            }
            catch (Exception)
            {
                tcpClient.Close();
            }
            return flag;
        }//IsPortOccupied(int port)


        // CGI モジュールを実行し、その結果を表示する(Processを共有するので一度に一つ)
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        internal void DoCGI(InputClass input, HttpListenerResponse response)
        {
            // Any exception from opening the script, starting the process or reading its output is
            // turned into the ErrorPage for this request.
            try
            {
                // CGI モジュールの実行
                cgiCommand = input.ReqString;

                // Redirecting standard output requires UseShellExecute to be false.
                this.cgi.StartInfo.UseShellExecute = false;

                // Without a "#!" line the script itself is run. For example,
                // "C:\web\cgi-bin\a.exe?x+y" gives FileName "C:\web\cgi-bin\a.exe" and Arguments
                // "x+y"; with no '?' Arguments is null.
                this.cgi.StartInfo.FileName = GetInterpreter(this.cgiCommand);
                if (this.cgi.StartInfo.FileName == "")      //nullを設定しても""が返る
                {
                    string[] names = this.cgiCommand.Split(new char[] { '?' }, 2);
                    this.cgi.StartInfo.FileName = names[0];
                    this.cgi.StartInfo.Arguments = names.Length > 1 ? names[1] : null;
                }
                else
                {
                    // With an interpreter, the script path and query become its arguments, as
                    // "...\hello.pl?name" gives "...\hello.pl name"; every '?' is replaced, not
                    // just the first.
                    this.cgi.StartInfo.Arguments = this.cgiCommand.Replace('?', ' ');
                }

                this.cgi.StartInfo.RedirectStandardOutput = true;
                this.cgi.StartInfo.RedirectStandardInput = true;
                this.cgi.StartInfo.RedirectStandardError = false;    //読まないエラー出力をパイプにすると、満杯でCGIが止まる
                this.cgi.StartInfo.CreateNoWindow = true;

                //コマンド・ウィンドウはなしでスタート
                this.cgi.Start();

                // Sends the response only after the process's output has been read to the end.
                OutputCGI(response);
            }

            catch (Exception)
            {
                SendText(response, Properties.Resources.ErrorPage);
                return;
            }
        }//DoCGI(InputClass input)

        //CGIの出力を返す
        private void OutputCGI(HttpListenerResponse response)
        {
            // ReadToEnd blocks until the script closes its standard output.
            string text = cgi.StandardOutput.ReadToEnd();
            string t = text;
            // If the output begins with a Content-Type header in any case, only that first line is
            // cut. For "Content-Type: text/html\r\n\r\n<p>" the CRLF is at index 23, and
            // Substring(24) keeps "\n\r\n<p>".
            if (t.ToLower().IndexOf("content-type") == 0)
            {
                t = text.Substring(text.IndexOf("\r\n") + 1);
            }
            // Encoding.Default is the system ANSI code page on .NET Framework, so the script's
            // text is re-encoded to that page rather than to UTF-8.
            byte[] buffer = Encoding.Default.GetBytes(t);

            response.ContentLength64 = buffer.Length;
            Stream output = response.OutputStream;
            output.Write(buffer, 0, buffer.Length);
            output.Close();
        }

        //#!/chpath/perl で始まっているときは実行ファイルを返す
        private string GetInterpreter(string cgiCommand)
        {
            // Reads the first line after a leading "#!" up to CR, LF or end of file;
            // "#!C:\Perl\bin\perl.exe\r\n" gives "C:\Perl\bin\perl.exe". It returns null when the
            // file does not start with "#!". Only the part before the first '?' is opened, and a
            // missing file throws into DoCGI's catch.
            string interpreter = null;
            string[] names = cgiCommand.Split('?');

            string fpath = names[0];

            FileStream fs = File.OpenRead(fpath);
            int b1 = fs.ReadByte();
            if (b1 == '#')
            {
                int b2 = fs.ReadByte();
                if (b2 == '!')
                {
                    List<byte> buff = new List<byte>();
                    int b = fs.ReadByte();
                    while (b != '\r' && b != '\n' && b != -1)
                    {
                        buff.Add((byte)b);
                        b = fs.ReadByte();
                    }
                    interpreter = System.Text.Encoding.Default.GetString(buff.ToArray(), 0, buff.Count);
                }

            }
            fs.Close();

            return interpreter;

        }//GetInterpreter(string fpath)


        //ファイル、ディレクトリを出力する
        internal void DoCommand(InputClass input, HttpListenerResponse response)
        {
            // ReqString looks like "list.cmd?...". InputClass routes only URLs containing ".cmd"
            // here, so extPoint is positive, and "query.cmd?caption=x" gives the command "query".
            string queryString = input.ReqString;
            // Stays the ErrorPage for unknown commands and when the object command is refused.
            string outputStr = Properties.Resources.ErrorPage;
            int extPoint = queryString.IndexOf(".cmd");
            string cmdstr = queryString.Substring(0, extPoint);

            //x1.01.09 検索ページ、編集ページを追加
            switch (cmdstr)
            {
                case "query":
                    //クエリによる検索
                    outputStr = DoQuery(input);
                    SendText(response, outputStr);
                    break;

                case "open":
                    //主としてパスが文字列の場合の処理
                    outputStr = this.DoOpen(input);
                    SendText(response, outputStr);
                    break;
                    
                case "image":
                    //ImageIndex.htmlから要求
                    DoImage(input, response);
                    // DoImage writes binary content to the response itself, so no text is sent
                    // here.
                    break;

                case "index":
                    //Windows.htmlから要求
                    outputStr = this.DoIndex(response);
                    SendText(response, outputStr);
                    break;

                case "groups":
                    //画像なしのレコードをグループ化して表示
                    outputStr = this.DoGroups(input, response);
                    SendText(response, outputStr);
                    break;

                case "list":
                    //ObjListから要求
                    //一覧を表示する
                    outputStr = this.DoObjList(input, response);
                    SendText(response, outputStr);
                    break;

                case "object":
                    //グループ表示をクリック
                    try
                    {
                        // An UnauthorizedAccessException from DoOpenPath leaves outputStr at the
                        // ErrorPage.
                        outputStr = this.DoOpenPath(input);
                    }
                    catch (UnauthorizedAccessException)
                    {
                        //タイトルのフォルダ以外の画像は拒否する(エラーページ)
                    }
                    SendText(response, outputStr);
                    break;

                case "config":
                    outputStr = DoConfig();
                    SendText(response, outputStr);
                    break;

                default:
                    SendText(response, outputStr);
                    break;

            }//switch

        }//DoCommand(InputClass input, HttpListenerResponse response)

        /// <summary>
        /// Builds the WHERE text of a title search from form fields. For "caption=abc&amp;type=2"
        /// it builds "caption like '%abc%' and type=2". Text fields are put inline with quotes
        /// doubled, while dates go through '?' placeholders whose values are collected in order.
        /// </summary>
        internal string DoQuery(InputClass input)
        {
            // Records whether any condition has been added yet, so later conditions are prefixed
            // with " and ".
            bool flag = false;  //フィールドを結合して入れ替える
            string val;         // フィールド値

            TitsHtmlPage page = new TitsHtmlPage(titsDb);

            StringBuilder qstr = new StringBuilder();           //クエリー
            List<object> values = new List<object>();           //クエリーの?に順に渡す値

            string reqstr = input.GetQueryContent();            //GETで提出したとき
            // The text after the first '?' is parsed; when there is no '?', IndexOf returns -1 and
            // the whole string is used.
            Dictionary<string, string> paras = this.GetParameters(reqstr.Substring(reqstr.IndexOf('?') + 1));

            // Conditions are appended in the order the dictionary enumerates its keys, and empty
            // values are skipped.
            foreach (string key in paras.Keys)
            {
                if (paras[key].Length > 0)
                {
                    switch (key)
                    {
                        case "caption":
                            //部分一致検索
                            val = ConvSystemString(paras[key]);
                            if (val != "")
                            {
                                qstr.Append(key);
                                qstr.Append(" like '");
                                qstr.Append("%");
                                qstr.Append(val.Replace("'", "''"));        //シングルクォートをエスケープ
                                qstr.Append("%'");
                                flag = true;
                            }
                            break;

                        case "category":
                        case "author":
                            //先頭一致検索
                            val = ConvSystemString(paras[key]);
                            if (val != "")
                            {
                                if (flag)
                                {
                                    qstr.Append(" and ");
                                }
                                qstr.Append(key);
                                qstr.Append(" like '");
                                qstr.Append(val.Replace("'", "''"));        //シングルクォートをエスケープ
                                qstr.Append("%'");
                                flag = true;
                            }
                            break;

                        case "type":
                            //等値検索
                            val = ConvSystemString(paras[key]);
                            int typeNo;
                            // "-1" stands for any type and adds no condition; non-numeric values
                            // are skipped as well.
                            if (val != "-1" && int.TryParse(val, out typeNo))
                            {
                                if (flag)
                                {
                                    qstr.Append(" and ");
                                }
                                qstr.Append(key);
                                qstr.Append("=");
                                qstr.Append(typeNo);
                                flag = true;
                            }
                            break;

                        case "tag":
                            //等値検索
                            val = ConvSystemString(paras[key]);
                            int tagNo;
                            if (int.TryParse(val, out tagNo))
                            {
                                if (flag)
                                {
                                    qstr.Append(" and ");
                                }
                                qstr.Append(key);
                                qstr.Append("=");
                                qstr.Append(tagNo);
                                flag = true;
                            }
                            break;

                        case "info":
                            //部分一致検索
                            val = ConvSystemString(paras[key]);
                            if (val != "")
                            {
                                if (flag)
                                {
                                    qstr.Append(" and ");
                                }
                                qstr.Append(key);
                                qstr.Append(" like '");
                                qstr.Append("%");
                                qstr.Append(val.Replace("'", "''"));        //シングルクォートをエスケープ
                                qstr.Append("%'");
                                flag = true;
                            }
                            break;

                        case "path":
                            //先頭一致検索
                            val = ConvSystemString(paras[key]);
                            if (val != "")
                            {
                                if (flag)
                                {
                                    qstr.Append(" and ");
                                }
                                qstr.Append(key);
                                qstr.Append(" like '");
                                qstr.Append(val.Replace("'", "''"));        //シングルクォートをエスケープ
                                qstr.Append("%'");
                                flag = true;
                            }
                            break;

                        // date1 opens a "tstamp between ?" clause, and date2 supplies the " and ?"
                        // that completes it, so the two only form a valid range when date1 comes
                        // first.
                        case "date1":
                            //範囲検索の開始
                            val = ConvSystemString(paras[key]);
                            if (val != "")
                            {
                                if (flag)
                                {
                                    qstr.Append(" and ");
                                }
                                qstr.Append("tstamp");
                                qstr.Append(" between ");
                                qstr.Append("?");
                                values.Add(val);
                                flag = true;
                            }
                            break;

                        case "date2":
                            val = ConvSystemString(paras[key]);
                            if (val != "")
                            {
                                qstr.Append(" and ");
                                qstr.Append("?");
                                values.Add(val);
                                flag = true;
                            }
                            break;

                    }//switch
                }//if
            }//foreach

            // QueryTitles receives the built condition, a page title and the placeholder values in
            // the order the '?' marks appear.
            return page.QueryTitles(qstr.ToString(), "Titlesテーブルに対するクエリー", values.ToArray());

        }//DoQuery(InputClass input)

        internal string DoOpen(InputClass input)
        {
            var outputStr = Properties.Resources.ErrorPage;
            TitsHtmlPage page = new TitsHtmlPage(titsDb);

            // リクストのquery部から画面に表示する情報のKeyを取得
            int objno = -1;
            string req = input.GetQueryContent();
            // The object number is the text after '?' in ReqString, so "open.cmd?15" gives 15;
            // anything non-numeric returns the ErrorPage.
            if (int.TryParse(input.ReqString.Substring(input.ReqString.IndexOf("?") + 1), out objno))
            {
                string path = this.titsDb.GetPath(objno);
                string name = this.titsDb.GetTitle(objno);
                int objectType = this.titsDb.GetObjectType(objno);

                // The checks run in a fixed order: image, HTML, text, a directory for object types
                // 1 or 2, a redirect for type 3, and otherwise the OnUnknownFile handler. When no
                // handler is set, the ErrorPage is returned.
                if ((AlwaysUseShell == false) && (IsImageFile(path)))
                {
                    outputStr = page.ShowImagePage(name, objno);
                }
                else if ((AlwaysUseShell == false) && (IsHtmlFile(path)))
                {
                    outputStr = page.ShowHtmlFile(name, objno);
                }
                else if ((AlwaysUseShell == false) && (IsTextFile(path)))
                {
                    outputStr = page.ShowTextFile(name, objno);
                }
                else if ((AlwaysUseShell == false)
                            && ((objectType == 1) || (objectType == 2))
                            && Directory.Exists(path))
                {
                    outputStr = page.ShowDirectory(objno);
                }
                else if (objectType == 3)
                {
                    outputStr = page.ReDirect(objno);
                }
                else if (onUnknownFile != null)
                {
                    //処理できないファイルは呼び出し元に開いてもらう
                    if (onUnknownFile(path))
                    {
                        outputStr = Properties.Resources.OpenFile;
                    }
                    else
                    {
                        outputStr = Properties.Resources.ErrorPage;
                    }
                }
            }

            return outputStr;
        }//DoOpen(InputClass input) 

        internal string DoOpenPath(InputClass input)
        {
            TitsHtmlPage page = new TitsHtmlPage(titsDb);

            // The text after '?' is passed on still encoded as the Base64 path; with no '?' the
            // whole ReqString is passed.
            string b64 = input.ReqString.Substring(input.ReqString.IndexOf("?") + 1);
            return page.ShowImagePage("", b64);
        }

        /// <summary>
        /// The query is either a Base64-encoded file path or an object number, and Null.jpg from
        /// the program folder is the fallback whenever nothing can be shown.
        /// </summary>
        internal void DoImage(InputClass input, HttpListenerResponse response)
        {
            int objno = -1;

            //クエリー部を取得する
            FileOutput output = new FileOutput(response);

            //リクエストのクエリ部(?foo=123&bar=456)が画面に表示するオブジェクト番号
            string req = input.GetQueryContent();

            //先ずパスの文字列かどうかを判定する
            {
                byte[] buff;
                String path = "";
                bool isPathString = false;

                try
                {
                    //bufferにバイナリに変換
                    buff = Convert.FromBase64String(req);

                    //bufferを使ってstring型に変換
                    path = System.Text.Encoding.Default.GetString(buff);
                    // A number such as 1234 is also valid Base64, so it decodes here first; unless
                    // that decoded text names an existing file, the second block below retries the
                    // query as an object number.
                    isPathString = true;
                }
                catch (Exception)
                {
                    //パスの文字列でなければオブジェクト番号として検索
                    if (int.TryParse(req, out objno))
                    {
                        path = this.titsDb.GetPath(objno);
                    }
                }

                //リクエストのKeyに一致するファイルがある場合は出力(パスの文字列は画像ファイルに限る)
                if (System.IO.File.Exists(path) && (!isPathString || IsImageFile(path)))
                {
                    output.OutputBinary(path);
                    return;
                }
            }

            // リクエストのKeyに一致するレコードがあり、画像ファイルの場合は出力
            if (int.TryParse(req, out objno))
            {
                //オブジェクト番号が得られたら、その画像を表示
                string path = this.titsDb.GetPath(objno);
                // A null path means no record has this number.
                if (path == null)
                {
                    //表示ファイルがない場合は、Null.jpgを返す
                    output.OutputBinary(Application.StartupPath + @"\" + "Null.jpg");
                    return;
                }

                // A record whose file is missing or is not an image also ends at Null.jpg below.
                if (IsImageFile(path) && System.IO.File.Exists(path))
                {
                    output.OutputBinary(path);
                    return;
                }
            }

            //表示できるファイルがない場合も、Null.jpgを返す
            output.OutputBinary(Application.StartupPath + @"\" + "Null.jpg");
        }//DoImage(InputClass input)
        
        internal string DoIndex(HttpListenerResponse response)
        {
            TitsHtmlPage page = new TitsHtmlPage(titsDb);
            // The category index page needs nothing from the request.
            return page.ShowCategories();
        }

        internal string DoGroups(InputClass input, HttpListenerResponse response)
        {
            string reqstr = input.GetQueryContent();                //GETで提出したとき
            // The query is the Base64 of the category name in the system code page; invalid Base64
            // throws FormatException.
            byte[] buff = Convert.FromBase64String(reqstr);
            string category = System.Text.Encoding.Default.GetString(buff);

            TitsHtmlPage page = new TitsHtmlPage(titsDb);
            return page.ShowGroups(category);
        }//DoGroups(InputClass input, HttpListenerResponse response)

        internal string DoObjList(InputClass input, HttpListenerResponse response)
        {
            string reqstr = input.GetQueryContent();                //GETで提出したとき
            byte[] buff = Convert.FromBase64String(reqstr);
            string str = System.Text.Encoding.Default.GetString(buff);

            // The decoded text is "cat=X&g=Y" in either order. It is split only at an '&' followed
            // by an optional space and "cat=" or "g=", so "cat=A&B&g=C" gives "cat=A&B" and "g=C".
            // Both parts must be present, or pairs[1] throws.
            string[] pairs = System.Text.RegularExpressions.Regex.Split(str, "&(?= ?(?:cat|g)=)");
            string[] first = pairs[0].Split(new char[] { '=' }, 2);
            string[] second = pairs[1].Split(new char[] { '=' }, 2);
            string category = "";
            if (first[0].Trim() == "cat")
            {
                category = first[1];
            }
            else if (second[0].Trim() == "cat")
            {
                category = second[1];
            }

            string grpname = "";
            if (first[0].Trim() == "g")
            {
                grpname = first[1];
            }
            else if (second[0].Trim() == "g")
            {
                grpname = second[1];
            }

            TitsHtmlPage page = new TitsHtmlPage(titsDb);
            return page.ShowObjects(category, grpname);
        }//DoObjList(InputClass input, HttpListenerResponse response)


        internal string DoConfig()
        {
            TitsHtmlPage page = new TitsHtmlPage(titsDb);
            // The config page shows the stored Port and home directory, not the listener prefix.
            return page.ShowConfig(this.Port, this.HomeDirectory);
        }


        //文字列のリストから 
        internal Dictionary<string, string> GetParameters(string req)
        {
            // Splits on '&' and then '='. Each item must contain '=', otherwise ss[1] throws,
            // which includes an empty req. A repeated key makes Add throw, and a value is cut at
            // any second '='.
            Dictionary<string, string> dic = new Dictionary<string, string>();
            string[] items = req.Split('&');
            foreach (string str in items)
            {
                string[] ss = str.Split('=');
                dic.Add(ss[0], ss[1]);
            }

            return dic;

        }//GetParameters(string req)

        //%エンコードされた文字列から、バイト配列を復元するための関数
        //%95%aa%e5%9c というように値が得られるので、
        //バイト配列に変換して、
        //.NETのutf-8のデコーダを使って、コード変換を行った。
        //http://msdn.microsoft.com/ja-jp/library/1e6wzz96.aspx
        internal byte[] ConvertToByte(string s)
        {
            // Returns null for empty input. The input is upper-cased so hex digits match in either
            // case, and plain letters come out upper-case too. "%C3%A9" gives bytes C3 and A9.
            if(s.Length==0) return null;
            List<byte>bytes=new List<byte>();
            string s1 = s.ToUpper();            //入力は文字列（英語、16進数のみ）
            int j = 0;
            do
            {
                //'%C3%Bb%C3%B1'
                if ((s1[j] == '%')&&(j < s1.Length - 2))
                {
                    //'3%Bb' 3, Bb
                    if (IsHexChar(s1[j + 1]) & IsHexChar(s1[j + 2]))
                    {
                        string ss = s1.Substring(j + 1, 2);
                        //16=10%2,   C3
                        byte cc = byte.Parse(ss, System.Globalization.NumberStyles.HexNumber);
                        bytes.Add(cc);
                        // Together with the j++ below this moves past all three characters of
                        // "%XX".
                        j += 2;
                    }
                }
                else
                {
                    //'%C'
                    bytes.Add((byte)(s1[j] & 0xff));
                }
                j++;
            } while (j < s1.Length);

            return bytes.ToArray();

        }//ConvertToByte(string s)

        internal bool IsHexChar(char c)
        {
            // Only upper-case A to F is needed, because ConvertToByte upper-cases its input first.
            if(char.IsDigit(c)) return true;
            if (c == 'A') return true;
            if (c == 'B') return true;
            if (c == 'C') return true;
            if (c == 'D') return true;
            if (c == 'E') return true;
            if (c == 'F') return true;
            return false;     

        }//IsHexChar(char c)

        internal string ConvSystemString(string x)
        {
            // Decoding stops when this 1024-character buffer is full, so longer values are cut to
            // 1024 characters.
            Char[] chars = new Char[1024];
            byte[] bytes = ConvertToByte(x);    //x はスペースを含んでもいいが、%2520を使う
            if (bytes == null) return "";

            System.Text.UTF8Encoding utf8 = new System.Text.UTF8Encoding();  
            System.Text.Decoder dec = utf8.GetDecoder();
            int bytesUsed = 0, charsUsed = 0;
            bool completed = false;
            // With flush set to true, an incomplete UTF-8 sequence at the end is flushed instead
            // of being held for more input, so "%E3%81%82" decodes to one character.
            dec.Convert(bytes, 0, bytes.Length, chars, 0, chars.Length, true,
                        out bytesUsed, out charsUsed, out completed);

            StringBuilder sb = new StringBuilder();
            for (int i = 0; i < charsUsed; i++)
                sb.Append(chars[i]);

            return sb.ToString();

        }//ConvSystemString(string x)

    }//class HttpClass
}//namespace TitsHttp
