/*
 * Each test reads pages from the one running service held by the shared Server fixture, through
 * its Get method or its HttpClient. Small helpers take a page's title, post the query form, and
 * list the record keys a result page links to through open.cmd. The assertions compare those key
 * lists and pieces of HTML with the catalogue the fixture serves, so expected keys such as 1,4
 * only hold for that data. The last test starts its own HomeServer instead and disposes it when
 * done.
 */
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net.Http;
using System.Text.RegularExpressions;
using Xunit;
using static Catalogue;

// Every page of the running TitsHttp.exe, through a real HTTP client on loopback.
public class PagesTests : IClassFixture<Server>
{
    private readonly Server s;

    public PagesTests(Server server)
    {
        s = server;
    }

    private string Get(string path)
    {
        return s.Get(path);
    }

    private static string Title(string page)
    {
        // The match stays within one line and yields an empty string when a page has no title, so
        // an unexpected page fails the comparison instead of throwing.
        return Regex.Match(page, "<title>(.*)</title>").Groups[1].Value;
    }

    // The query page's form, sent with the given fields filled in.
    private string Query(params string[] fields)
    {
        // The form is rebuilt from every name="..." attribute of query.html, so the post carries
        // the same fields a browser would send: type defaults to -1 and every other field to
        // empty. ToDictionary throws if the page names a field twice.
        Dictionary<string, string> form = Regex.Matches(Get("query.html"), "name=\"(\\w+)\"").Cast<Match>()
            .ToDictionary(m => m.Groups[1].Value, m => m.Groups[1].Value == "type" ? "-1" : "");
        // The fields come as name, value pairs, for example ("date1", "20240201", "date2",
        // "20240430"). A name that the page lacks is still added to the post.
        for (int i = 0; i < fields.Length; i += 2) form[fields[i]] = fields[i + 1];
        return s.Client.PostAsync(s.Url + "query.cmd", new FormUrlEncodedContent(form)).Result.Content.ReadAsStringAsync().Result;
    }

    private static string Keys(string page)
    {
        // Keys are kept in page order and joined by commas, and a page with no open.cmd link gives
        // an empty string.
        return string.Join(",", Regex.Matches(page, @"open\.cmd\?(\d+)").Cast<Match>().Select(m => m.Groups[1].Value));
    }

    [Fact]
    public void HomeQueryConfigAndUnknownPages()
    {
        string home = Get("index.html");
        // The empty path serves the same page as index.html.
        Assert.Equal(home, Get(""));
        foreach (string link in new[] { "/index.cmd", "/query.html", "/config.cmd" }) Assert.Contains("href=\"" + link + "\"", home);
        Assert.Contains("action=\"/query.cmd\"", Get("query.html"));
        string config = Get("config.cmd");
        Assert.Contains("<td>" + new System.Uri(s.Url).Port + "</td>", config);
        Assert.Contains("Data Source=" + s.Db, config);
        // An unknown file and an unknown .cmd command both give the error page.
        Assert.Equal("エラー", Title(Get("nosuch")));
        Assert.Equal("エラー", Title(Get("zzz.cmd")));
    }

    [Fact]
    public void QueryByEachFieldAndWithNoResult()
    {
        // The caption only has to contain the text, so 画像 matches both 1 and 4.
        string page = Query("caption", "画像");
        Assert.Equal("1,4", Keys(page));
        Assert.Contains("<td>赤い画像</td><td>" + s.P("a.jpg") + "</td><td>写真</td><td>山田</td><td>red info</td>", page);
        Assert.Equal("2,3,6,7,8", Keys(Query("category", "文")));
        Assert.Equal("1,4,5", Keys(Query("author", "山")));
        Assert.Equal("4,5", Keys(Query("type", "1")));
        Assert.Equal("2,4", Keys(Query("tag", "5")));
        Assert.Equal("1,2", Keys(Query("info", "info")));
        Assert.Equal("4", Keys(Query("path", s.P("i"))));
        Assert.Equal("2,3,4", Keys(Query("date1", "20240201", "date2", "20240430")));
        // A stray quote in a date gives the empty-result message, not the error page.
        Assert.Contains("クエリー結果が空です。", Query("date1", "20240201'", "date2", "20240430"));
        Assert.Contains("クエリー結果が空です。", Query("caption", "zzz"));
    }

    [Fact]
    public void CategoriesLeadToGroupsAndTheirTitles()
    {
        string categories = Get("index.cmd");
        // Each step follows the link whose text is the category or group name, as a user would
        // click it.
        string groups = Get(Regex.Match(categories, "href=\"([^\"]+)\">写真<").Groups[1].Value);
        string list = Get(Regex.Match(groups, "href=\"([^\"]+)\">山田<").Groups[1].Value);
        Assert.Contains("<h1>写真 / 山田一覧</h1>", list);
        Assert.Equal("1,4,5", Keys(list));
        // A group whose name holds '&', and a category in angle brackets, are shown as text.
        list = Get(Regex.Match(groups, "href=\"([^\"]+)\">トム&ジェリー<").Groups[1].Value);
        Assert.Contains("<h1>写真 / トム&amp;ジェリー一覧</h1>", list);
        Assert.Equal("10", Keys(list));
        // The encoded category name is decoded and shown escaped in the title.
        Assert.Contains("<title>&lt;新&gt;一覧</title>", Get("groups.cmd?" + B64("<新>")));
    }

    [Fact]
    public void OpensImageTextAndHtmlFiles()
    {
        Assert.Contains("<img src=\"image.cmd?1\" />", Get("open.cmd?1"));
        Assert.Contains("<pre>\r\n日本語 &lt;b&gt; &amp; z</pre>", Get("open.cmd?2"));
        Assert.Contains(s.P("h.html") + "を開きました。", Get("open.cmd?3"));
        // Opening starts a program on this machine, which leaves the marker file some time later,
        // so the test waits for it.
        Assert.True(Until(() => File.Exists(s.P("h.ran"))));
    }

    [Fact]
    public void OpensFolderAsThumbnailTableOrPlainList()
    {
        string thumbs = Get("open.cmd?4");
        Assert.Contains("<table>", thumbs);
        Assert.Contains("<img src=\"image.cmd?" + B64(s.P("imgs") + "\\thumb\\1.jpg") + "\"", thumbs);
        Assert.Contains("<img src=\"image.cmd?0\"", thumbs);
        // Each of the three images in the folder links to its own object page.
        Assert.Equal(3, Regex.Matches(thumbs, "object.cmd").Count);
        string list = Get("open.cmd?5");
        // An object link encodes its whole query, f= path and &pk= key together.
        Assert.Contains("<a href=\"object.cmd?" + B64("f=" + s.P("plain/x.jpg") + "&pk=5") + "\">x.jpg</a>", list);
        Assert.Contains(">y.jpg</a>", list);
    }

    [Fact]
    public void OpensUrlAsRedirectAndOtherFilesOnThisMachine()
    {
        Assert.Contains("<meta http-equiv=\"refresh\" content=\"0;URL=http://example.invalid/\" />", Get("open.cmd?6"));
        Assert.Equal("ファイルを開きました", Title(Get("open.cmd?7")));
        Assert.True(Until(() => File.Exists(s.P("other.ran"))));
        Assert.Equal("エラー", Title(Get("open.cmd?8")));   // not to be started
    }

    [Fact]
    public void ImagesByKeyAndByEncodedPath()
    {
        HttpResponseMessage r = s.Client.GetAsync(s.Url + "image.cmd?1").Result;
        Assert.Equal("image/jpeg", r.Content.Headers.ContentType.MediaType);
        Assert.Equal(File.ReadAllBytes(s.P("a.jpg")), r.Content.ReadAsByteArrayAsync().Result);
        Assert.Equal(File.ReadAllBytes(s.P("imgs/2.jpg")), s.Client.GetByteArrayAsync(s.Url + "image.cmd?" + B64(s.P("imgs/2.jpg"))).Result);
        // This placeholder comes back for any image that cannot be served.
        byte[] none = File.ReadAllBytes(Path.Combine(SuiteOut, "Null.jpg"));
        // A key with no title, a title whose file is gone, a path to a file that is no image.
        foreach (string q in new[] { "99", "9", B64(s.P("t.txt")) }) Assert.Equal(none, s.Client.GetByteArrayAsync(s.Url + "image.cmd?" + q).Result);
    }

    [Fact]
    public void ObjectPageLinksFirstPreviousAndNextAndRefusesOtherFolders()
    {
        string[] f = Directory.GetFiles(s.P("imgs"));
        // f[1] is the middle image, so the first and the previous links both lead to f[0].
        string page = Get("object.cmd?" + B64("f=" + f[1] + "&pk=4"));
        Assert.Contains("<a href=\"object.cmd?" + B64("f=" + f[0] + "&pk=4") + "\">先頭の画像</a>", page);
        Assert.Contains("<a href=\"object.cmd?" + B64("f=" + f[0] + "&pk=4") + "\">前の画像</a>", page);
        Assert.Contains("<a href=\"object.cmd?" + B64("f=" + f[2] + "&pk=4") + "\">次の画像</a>", page);
        Assert.Contains("<img src=\"image.cmd?" + B64(f[1]) + "\" />", page);
        // A file outside the record's folder is refused with the error page.
        Assert.Equal("エラー", Title(Get("object.cmd?" + B64("f=" + s.P("a.jpg") + "&pk=4"))));
        string amp = s.P("plain/x&y=z.jpg");
        // Because the whole query is encoded, an '&' and an '=' inside a file name do not split
        // it.
        Assert.Contains("<img src=\"image.cmd?" + B64(amp) + "\" />", Get("object.cmd?" + B64("f=" + amp + "&pk=5")));
    }

    [Fact]
    public void HomeDirectoryServesItsFilesAndRunsCgiThroughItsInterpreter()
    {
        using (Server h = new HomeServer())
        {
            Assert.Equal("<p>own home</p>", h.Get(""));
            Assert.Contains("<p>cgi abc</p>", h.Get("cgi-bin/hello.cgi?abc"));
            Assert.Equal("abc\n", h.Get("cgi-bin/echo.cgi?abc"));
            Assert.Equal("エラー", Title(h.Get("cgi-bin/nosuch.cgi")));
        }
    }
}
