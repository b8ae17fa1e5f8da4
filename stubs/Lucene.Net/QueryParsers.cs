// Stand-in for Lucene.Net 1.4's static QueryParser.Parse and MultiFieldQueryParser.Parse,
// over Lucene.Net 4.8's classic query parser.
extern alias L48;
using Lucene.Net.Analysis;
using Lucene.Net.Search;
using Classic = L48::Lucene.Net.QueryParsers.Classic;
using L48Util = L48::Lucene.Net.Util;

namespace Lucene.Net.QueryParsers
{
    public class QueryParser
    {
        public static Query Parse(string query, string field, Analyzer analyzer) =>
            new Query(new Classic.QueryParser(L48Util.LuceneVersion.LUCENE_48, field, analyzer.Inner).Parse(query));
    }

    public class MultiFieldQueryParser
    {
        /// <summary>
        /// 1.4 ORed per-field parses; 4.8 spreads each term over the fields.
        /// </summary>
        public static Query Parse(string query, string[] fields, Analyzer analyzer) =>
            new Query(new Classic.MultiFieldQueryParser(L48Util.LuceneVersion.LUCENE_48, fields, analyzer.Inner).Parse(query));
    }
}
