/*
 * Writes an HTTP listener response: either UTF-8 HTML text or the bytes of a file. It sets the
 * content type, writes the whole buffer with a length header and closes the output stream. That
 * close completes the response, so each FileOutput serves one reply.
 */
using System.IO;
using System.Net;
using System.Text;

namespace TitsHttp
{
    //レスポンスにテキスト、ファイルを出力するクラス
    public class FileOutput
    {
        private HttpListenerResponse response;

        public FileOutput(HttpListenerResponse response)
        {
            this.response = response;
        }

        public void OutputText(string text)
        {
            response.ContentType = "text/html; charset=utf-8";
            Output(Encoding.UTF8.GetBytes(text));
        }

        //ファイルの内容をそのまま出力する(ないときは404)
        public void OutputBinary(string path)
        {
            // A missing file ends the response with status 404 and no body.
            if (!File.Exists(path))
            {
                response.StatusCode = 404;
                response.Close();
                return;
            }
            // An extension not in the list leaves the content type unset. The comparison ignores
            // case, so ".JPG" counts as ".jpg".
            switch (Path.GetExtension(path).ToLower())
            {
                case ".jpg": response.ContentType = "image/jpeg"; break;
                case ".png": response.ContentType = "image/png"; break;
                case ".gif": response.ContentType = "image/gif"; break;
                case ".htm":
                case ".html": response.ContentType = "text/html"; break;
            }
            Output(File.ReadAllBytes(path));
        }

        private void Output(byte[] buffer)
        {
            // The length is set before the first write, as HttpListenerResponse requires.
            response.ContentLength64 = buffer.Length;
            Stream output = response.OutputStream;
            output.Write(buffer, 0, buffer.Length);
            output.Close();
        }
    }//class FileOutput
}//namespace TitsHttp
