/*
 * Declares callback signatures that pass message strings or a file path to handlers.
 */
namespace TitsHttp
{
   public delegate void NotifyStatus(string msg);

   public delegate void NotifyHttpService(string msg);

   public delegate bool NotifyUnknownFile(string path);
}
