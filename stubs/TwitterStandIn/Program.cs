// Stand-in for the Twitter service that JustTweets was written for, which can't be had: a small
// HTTP proxy server on this machine that answers the program's requests from tweets.txt.
//   http://search.twitter.com/search.atom?q=...      Atom search (by words, or from:user)
//   http://twitter.com/{owner}/{list}                a list page
// Start: mono TwitterStandIn.exe [port] (8642 by default, the proxy in JustTweets' App.config).
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Security;
using System.Text;
using System.Xml.Linq;

/// <summary>
/// Serves only on the loopback address, and only the two kinds of request that JustTweets makes,
/// answering from tweets read once out of tweets.txt at start; the real Twitter service answered
/// many more URLs, while here every other target gets 404 Not Found, requests are handled one at a
/// time, and each connection gets a single answer and is then closed.
/// </summary>
class Program
{
    class Tweet
    {
        public DateTime Published;
        public string User;
        public string[] Lists;
        public string Text;
        public int Id;
    }

    static readonly XNamespace Atom = "http://www.w3.org/2005/Atom";

    static void Main(string[] args)
    {
        var port = args.Length > 0 ? int.Parse(args[0]) : 8642;
        var tweets = File.ReadAllLines(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "tweets.txt"))
                         .Where(l => l.Length > 0 && !l.StartsWith("#"))
                         .Select(l => l.Split('\t'))
                         .Select((f, i) => new Tweet
                         {
                             Published = DateTime.Parse(f[0], CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal),
                             User = f[1],
                             Lists = f[2].Split(new[] { ',' }, StringSplitOptions.RemoveEmptyEntries),
                             Text = f[3],
                             Id = i + 1
                         })
                         .OrderByDescending(t => t.Published).ToList();

        var listener = new TcpListener(IPAddress.Loopback, port);
        listener.Start();
        Console.WriteLine("Serving {0} tweets on localhost:{1}", tweets.Count, port);
        while (true)
            using (var client = listener.AcceptTcpClient())
            using (var stream = client.GetStream())
                Answer(stream, tweets);
    }

    static void Answer(Stream stream, List<Tweet> tweets)
    {
        var reader = new StreamReader(stream, Encoding.ASCII);
        var requestLine = reader.ReadLine() ?? "";
        while (!string.IsNullOrEmpty(reader.ReadLine())) { }

        var target = requestLine.Split(' ').Skip(1).FirstOrDefault() ?? "";
        Console.WriteLine(requestLine);
        Uri url;
        string type = "text/plain", body = "Not found";
        var status = "404 Not Found";
        if (Uri.TryCreate(target, UriKind.Absolute, out url))
        {
            var segments = url.AbsolutePath.Trim('/').Split('/');
            if (url.Host == "search.twitter.com" && url.AbsolutePath == "/search.atom")
            {
                status = "200 OK";
                type = "application/atom+xml";
                body = SearchAtom(tweets, Uri.UnescapeDataString(url.Query.TrimStart('?').Replace("q=", "").Replace('+', ' ')));
            }
            else if (url.Host == "twitter.com" && segments.Length == 2)
            {
                status = "200 OK";
                type = "text/html";
                body = ListPage(tweets.Where(t => t.Lists.Contains(segments[0] + "/" + segments[1], StringComparer.OrdinalIgnoreCase)));
            }
        }

        var content = Encoding.UTF8.GetBytes(body);
        var head = Encoding.ASCII.GetBytes(string.Format(
            "HTTP/1.1 {0}\r\nContent-Type: {1}; charset=utf-8\r\nContent-Length: {2}\r\nConnection: close\r\n\r\n", status, type, content.Length));
        stream.Write(head, 0, head.Length);
        stream.Write(content, 0, content.Length);
    }

    static string SearchAtom(IEnumerable<Tweet> tweets, string query)
    {
        var found = query.StartsWith("from:")
            ? tweets.Where(t => t.User.Equals(query.Substring(5), StringComparison.OrdinalIgnoreCase))
            : tweets.Where(t => query.Split(' ').All(w => t.Text.IndexOf(w, StringComparison.OrdinalIgnoreCase) >= 0));
        var feed = new XElement(Atom + "feed", new XElement(Atom + "title", query + " - Twitter Search"),
            found.Select(t => new XElement(Atom + "entry",
                new XElement(Atom + "published", t.Published.ToString("yyyy-MM-ddTHH:mm:ssZ", CultureInfo.InvariantCulture)),
                new XElement(Atom + "title", t.Text),
                new XElement(Atom + "link", new XAttribute("type", "text/html"), new XAttribute("href", StatusUrl(t))),
                new XElement(Atom + "link", new XAttribute("type", "image/png"), new XAttribute("href", ImageUrl(t))),
                new XElement(Atom + "author", new XElement(Atom + "name", t.User + " (" + t.User + ")")))));
        return new XDocument(feed).ToString();
    }

    static string ListPage(IEnumerable<Tweet> tweets)
    {
        var html = new StringBuilder("<html><body><ol class=\"statuses\">\n");
        foreach (var t in tweets)
            html.AppendFormat(CultureInfo.InvariantCulture,
                "<li class=\"status\">\n<img class=\"photo fn\" src=\"{0}\" />\n<a class=\"tweet-url screen-name\" href=\"http://twitter.com/{1}\">{1}</a>\n" +
                "<span class=\"entry-content\">{2}</span>\n<a class=\"entry-date\" href=\"{3}\"><span class=\"published timestamp\" data=\"{{time:'{4:ddd MMM dd HH:mm:ss} +0000 {4:yyyy}'}}\">{4:g}</span></a>\n</li>\n",
                ImageUrl(t), t.User, SecurityElement.Escape(t.Text), StatusUrl(t), t.Published);
        return html.Append("</ol></body></html>").ToString();
    }

    static string StatusUrl(Tweet t)
    {
        return "http://twitter.com/" + t.User + "/statuses/" + t.Id;
    }

    static string ImageUrl(Tweet t)
    {
        return "http://a0.twimg.com/profile_images/" + t.User + ".png";
    }
}
