// Stand-in for Index_Filter.Parser, the text extractor the full-text indexer feeds on: the text of
// plain-text, markup and RTF files, and of the zipped-XML office formats (.docx/.xlsx/.pptx, .odt/.ods/.odp).
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Net;
using System.Text;
using System.Text.RegularExpressions;

namespace Index_Filter
{
    public class Parser
    {
        static readonly string[] plain = { ".txt", ".csv", ".log", ".ini" };
        static readonly string[] markup = { ".xml", ".htm", ".html" };
        static readonly string[] zipped = { ".docx", ".xlsx", ".pptx", ".odt", ".ods", ".odp" };
        static readonly Encoding Ansi = Encoding.GetEncoding(1252); // RTF's \'hh escapes

        public static bool IsParseable(string path)
        {
            string ext = Path.GetExtension(path).ToLowerInvariant();
            return plain.Contains(ext) || markup.Contains(ext) || zipped.Contains(ext) || ext == ".rtf";
        }

        // The document's text; "" for a kind it cannot read.
        public static string Parse(string path)
        {
            string ext = Path.GetExtension(path).ToLowerInvariant();
            if (plain.Contains(ext)) return File.ReadAllText(path, Encoding.Default);
            if (markup.Contains(ext)) return StripTags(File.ReadAllText(path, Encoding.Default));
            if (ext == ".rtf") return StripRtf(File.ReadAllText(path, Encoding.Default));
            if (zipped.Contains(ext)) return ZippedXmlText(path);
            return "";
        }

        static string StripTags(string s)
        {
            s = Regex.Replace(s, @"<(script|style)\b.*?</\1\s*>", " ", RegexOptions.IgnoreCase | RegexOptions.Singleline);
            s = Regex.Replace(s, @"<!--.*?-->|<[^>]*>", " ", RegexOptions.Singleline);
            return WebUtility.HtmlDecode(s);
        }

        // Text of an RTF document: control words and groups that hold no text (font and colour
        // tables, style sheets, pictures, "\*" destinations) are dropped.
        static string StripRtf(string rtf)
        {
            var sb = new StringBuilder();
            int depth = 0, skipFrom = int.MaxValue;
            for (int i = 0; i < rtf.Length; i++)
            {
                char c = rtf[i];
                if (c == '{') { depth++; continue; }
                if (c == '}') { if (depth-- == skipFrom) skipFrom = int.MaxValue; continue; }
                if (c == '\\' && i + 1 < rtf.Length)
                {
                    char n = rtf[i + 1];
                    if (n == '\\' || n == '{' || n == '}') { if (depth < skipFrom) sb.Append(n); i++; continue; }
                    if (n == '\'' && i + 3 < rtf.Length)
                    {
                        if (depth < skipFrom) sb.Append(Ansi.GetString(new[] { System.Convert.ToByte(rtf.Substring(i + 2, 2), 16) }));
                        i += 3; continue;
                    }
                    if (n == '*') { if (depth < skipFrom) skipFrom = depth; i++; continue; }
                    var m = Regex.Match(rtf.Substring(i + 1, System.Math.Min(40, rtf.Length - i - 1)), @"^([a-zA-Z]+)(-?\d+)? ?");
                    if (!m.Success) { i++; continue; }
                    string word = m.Groups[1].Value;
                    if (depth < skipFrom && (word == "fonttbl" || word == "colortbl" || word == "stylesheet" || word == "info" || word == "pict"))
                        skipFrom = depth;
                    else if (depth < skipFrom && (word == "par" || word == "line" || word == "tab" || word == "cell" || word == "row"))
                        sb.Append(word == "tab" ? '\t' : '\n');
                    i += m.Length;
                    continue;
                }
                if (c == '\r' || c == '\n') continue;
                if (depth < skipFrom) sb.Append(c);
            }
            return sb.ToString();
        }

        static string ZippedXmlText(string path)
        {
            var sb = new StringBuilder();
            using (var zip = new ZipArchive(File.OpenRead(path), ZipArchiveMode.Read))
                foreach (var e in zip.Entries.Where(e =>
                    e.FullName == "word/document.xml" || e.FullName == "xl/sharedStrings.xml" ||
                    (e.FullName.StartsWith("ppt/slides/slide") && e.FullName.EndsWith(".xml")) ||
                    e.FullName == "content.xml"))
                    using (var r = new StreamReader(e.Open()))
                    {
                        // Runs of one word may be split across tags: tags go, paragraph ends part.
                        string xml = Regex.Replace(r.ReadToEnd(), @"</(w:p|a:p|text:p|text:h|si)>|<(w:tab|w:br|text:tab|text:s|text:line-break)\b[^>]*>", "\n");
                        sb.Append(WebUtility.HtmlDecode(Regex.Replace(xml, @"<[^>]*>", ""))).Append('\n');
                    }
            return sb.ToString();
        }
    }
}
