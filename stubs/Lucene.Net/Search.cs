// Stand-in for Lucene.Net 1.4's IndexSearcher(path), Query and Hits, over Lucene.Net 4.8.
extern alias L48;
using Lucene.Net.Documents;
using Lucene.Net.Store;
using L48Index = L48::Lucene.Net.Index;
using L48Search = L48::Lucene.Net.Search;

namespace Lucene.Net.Search
{
    public class Query
    {
        internal readonly L48Search.Query Inner;
        internal Query(L48Search.Query q) { Inner = q; }
        public override string ToString() => Inner.ToString();
    }

    public class IndexSearcher
    {
        readonly L48::Lucene.Net.Store.Directory dir;
        readonly L48Index.DirectoryReader reader;
        internal readonly L48Search.IndexSearcher Inner;

        public IndexSearcher(string path)
        {
            dir = Legacy.Open(Legacy.FullPath(path));
            reader = L48Index.DirectoryReader.Open(dir);
            Inner = new L48Search.IndexSearcher(reader);
        }

        // All hits, best first.
        public Hits Search(Query query) =>
            new Hits(this, Inner.Search(query.Inner, System.Math.Max(1, reader.MaxDoc)));

        public void Close()
        {
            reader.Dispose();
            dir.Dispose();
        }
    }

    public class Hits
    {
        readonly IndexSearcher searcher;
        /// <summary>
        /// All hits are held here from the start, whereas 1.4's Hits fetched further hits from the
        /// searcher only as higher positions were asked for.
        /// </summary>
        readonly L48Search.ScoreDoc[] docs;
        readonly float norm = 1f;

        internal Hits(IndexSearcher s, L48Search.TopDocs top)
        {
            searcher = s;
            docs = top.ScoreDocs;
            if (docs.Length > 0 && top.MaxScore > 1f) norm = 1f / top.MaxScore; // 1.4: scores at most 1
        }

        public int Length() => docs.Length;
        public Document Doc(int n) => new Document(searcher.Inner.Doc(docs[n].Doc));
        public float Score(int n) => docs[n].Score * norm;
        public int Id(int n) => docs[n].Doc;
    }
}
