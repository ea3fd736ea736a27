// Stand-in for the commercial TX Text Control (TXTextControl.TextControl, not served): a windowless
// text control holding one document, loaded from HTML or plain text and saved as plain text or as an
// HTML page. Only the members the auto reminder engine calls. Invoke runs the call at once on the
// calling thread (there is no window handle), once CreateControl has run and until Dispose.
using System;
using System.IO;
using System.Net;
using System.Text;
using System.Text.RegularExpressions;

namespace TXTextControl
{
    public enum StringStreamType
    {
        PlainText,
        HTMLFormat
    }

    /// <summary>How images are written into a saved HTML page.</summary>
    public enum ImageSaveMode
    {
        /// <summary>Local image files are embedded as data: URIs.</summary>
        Base64
    }

    /// <summary>Where the document's style sheets are written in a saved HTML page.</summary>
    public enum CssSaveMode
    {
        /// <summary>In a style element of the page itself.</summary>
        Inline
    }

    public class SaveSettings
    {
        public ImageSaveMode ImageSaveMode { get; set; }
        public CssSaveMode CssSaveMode { get; set; }
    }

    public class TextControl : IDisposable
    {
        private const RegexOptions Html = RegexOptions.IgnoreCase | RegexOptions.Singleline;
        private bool created;
        private string bodyHtml = "";
        private string styles = "";

        public bool IsDisposed { get; private set; }

        public void CreateControl()
        {
            if (IsDisposed) throw new ObjectDisposedException(nameof(TextControl));
            created = true;
        }

        public object Invoke(Delegate method, params object[] args)
        {
            if (IsDisposed) throw new ObjectDisposedException(nameof(TextControl));
            if (!created) throw new InvalidOperationException("Invoke cannot be called on a control until it has been created.");
            return method.DynamicInvoke(args);
        }

        /// <summary>Replaces the document with the given text (Nothing loads an empty document).</summary>
        public void Load(string text, StringStreamType type)
        {
            text = text ?? "";
            styles = "";
            if (type == StringStreamType.PlainText)
            {
                var paragraphs = new StringBuilder();
                foreach (string line in Regex.Split(text, "\r\n|\n|\r"))
                    paragraphs.Append("<p>").Append(WebUtility.HtmlEncode(line)).Append("</p>");
                bodyHtml = paragraphs.ToString();
                return;
            }
            foreach (Match style in Regex.Matches(text, @"<style\b[^>]*>(.*?)</style\s*>", Html))
                styles += style.Groups[1].Value.Trim() + "\r\n";
            text = Regex.Replace(text, @"<!--.*?-->|<(style|script)\b[^>]*>.*?</\1\s*>", "", Html);
            Match body = Regex.Match(text, @"<body\b[^>]*>(.*?)(</body\s*>|$)", Html);
            if (body.Success)
                text = body.Groups[1].Value;
            else
                text = Regex.Replace(text, @"<head\b[^>]*>.*?</head\s*>|<!DOCTYPE[^>]*>|<\?xml[^>]*>|</?html\b[^>]*>", "", Html);
            bodyHtml = text.Trim();
        }

        public void Save(out string text, StringStreamType type, SaveSettings settings)
        {
            text = type == StringStreamType.PlainText ? ToPlainText(bodyHtml) : ToHtmlPage(settings);
        }

        private string ToHtmlPage(SaveSettings settings)
        {
            string body = bodyHtml;
            if (settings != null && settings.ImageSaveMode == ImageSaveMode.Base64)
                body = Regex.Replace(body, @"(<img\b[^>]*?\bsrc\s*=\s*)([""'])(.*?)\2", m => m.Groups[1].Value + m.Groups[2].Value + EmbedImage(m.Groups[3].Value) + m.Groups[2].Value, Html);
            var page = new StringBuilder();
            page.Append("<!DOCTYPE html>\r\n<html>\r\n<head>\r\n<meta http-equiv=\"Content-Type\" content=\"text/html; charset=utf-8\" />\r\n");
            if (styles.Length > 0 && settings != null && settings.CssSaveMode == CssSaveMode.Inline)
                page.Append("<style type=\"text/css\">\r\n").Append(styles).Append("</style>\r\n");
            page.Append("</head>\r\n<body>\r\n").Append(body).Append("\r\n</body>\r\n</html>");
            return page.ToString();
        }

        /// <summary>A local image file becomes a data: URI; any other source stays as it is.</summary>
        private static string EmbedImage(string source)
        {
            string path = WebUtility.HtmlDecode(source);
            if (path.StartsWith("file:", StringComparison.OrdinalIgnoreCase))
                path = new Uri(path).LocalPath;
            if (Regex.IsMatch(path, "^[a-z][a-z0-9+.-]+:", RegexOptions.IgnoreCase) || !File.Exists(path))
                return source;
            string extension = Path.GetExtension(path).TrimStart('.').ToLowerInvariant();
            string mime = extension == "jpg" ? "image/jpeg" : extension == "svg" ? "image/svg+xml" : "image/" + extension;
            return "data:" + mime + ";base64," + Convert.ToBase64String(File.ReadAllBytes(path));
        }

        /// <summary>
        /// Whitespace collapses as a browser shows it; a line break per br, paragraph, heading, list
        /// item, table row and division; a tab between table cells; entities decoded.
        /// </summary>
        private static string ToPlainText(string html)
        {
            string text = Regex.Replace(html, @"\s+", " ");
            text = Regex.Replace(text, @"<br\b[^>]*>", "\u0001", Html);
            text = Regex.Replace(text, @"</?(p|div|h[1-6]|li|tr|table|ul|ol|blockquote|pre|hr)\b[^>]*>", "\n", Html);
            text = Regex.Replace(text, @"</t[dh]\s*>", "\t", Html);
            text = Regex.Replace(text, @"<[^>]*>", "");
            text = WebUtility.HtmlDecode(text).Replace('\u00A0', ' ');
            text = Regex.Replace(text, @"[ ]*\n[\s]*", "\n").Replace('\u0001', '\n');
            text = Regex.Replace(text, @"[ \t]+\n|\n[ ]+", "\n");
            return text.Trim(' ', '\n', '\t').Replace("\n", "\r\n");
        }

        public void Dispose()
        {
            IsDisposed = true;
        }
    }
}
