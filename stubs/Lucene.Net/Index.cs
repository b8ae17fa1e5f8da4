// Stand-in for Lucene.Net 1.4's IndexWriter, IndexReader (Open, Unlock, Delete) and Term,
// over Lucene.Net 4.8. One 4.8 writer per index folder at a time: a reader's Delete goes through
// the writer the process has open on that folder (the program opens a writer, then a reader,
// then forces the lock open to delete), else through a writer of its own that Close commits.
extern alias L48;
using System.Collections.Generic;
using Lucene.Net.Analysis;
using Lucene.Net.Documents;
using Lucene.Net.Store;
using L48Index = L48::Lucene.Net.Index;
using L48Search = L48::Lucene.Net.Search;
using L48Util = L48::Lucene.Net.Util;

namespace Lucene.Net.Index
{
    public class Term
    {
        internal readonly L48Index.Term Inner;
        public Term(string field, string text) { Inner = new L48Index.Term(field, text); }
    }

    public class IndexWriter
    {
        static readonly Dictionary<string, IndexWriter> open = new Dictionary<string, IndexWriter>();
        internal L48Index.IndexWriter Inner;
        readonly string path;
        readonly L48::Lucene.Net.Store.Directory dir;

        public IndexWriter(string path, Analyzer a, bool create)
        {
            this.path = Legacy.FullPath(path);
            // A writer of this process left open on the folder (an early exit that skipped Close)
            // would hold the write lock: close it, keeping what it did.
            Opened(this.path)?.Close();
            System.IO.Directory.CreateDirectory(this.path);
            dir = Legacy.Open(this.path);
            var cfg = new L48Index.IndexWriterConfig(L48Util.LuceneVersion.LUCENE_48, a.Inner)
            {
                OpenMode = create ? L48Index.OpenMode.CREATE : L48Index.OpenMode.CREATE_OR_APPEND
            };
            Inner = new L48Index.IndexWriter(dir, cfg);
            Inner.Commit(); // as in 1.4, the (new) index exists from here on
            Legacy.Mark(this.path);
            lock (open) open[this.path] = this;
        }

        internal static IndexWriter Opened(string fullPath)
        {
            lock (open) return open.TryGetValue(fullPath, out var w) ? w : null;
        }

        public void AddDocument(Document doc) => Inner.AddDocument(doc.Inner);

        // Merges the index into one segment and commits it, as 1.4's optimize did.
        public void Optimize()
        {
            Inner.ForceMerge(1);
            Inner.Commit();
        }

        public void Close()
        {
            if (Inner == null) return;
            Inner.Dispose(); // commits
            Inner = null;
            dir.Dispose();
            lock (open) if (open.TryGetValue(path, out var w) && w == this) open.Remove(path);
            Legacy.Mark(path);
        }
    }

    public class IndexReader
    {
        readonly string path;
        IndexWriter writer, own;

        IndexReader(string path) { this.path = path; }

        public static IndexReader Open(Lucene.Net.Store.Directory directory) => new IndexReader(directory.Path);

        // Forcibly unlocks the index; a lock held by this process's open writer stays, since
        // deletes go through that writer.
        public static void Unlock(Lucene.Net.Store.Directory directory)
        {
            if (IndexWriter.Opened(directory.Path) != null) return;
            using (var d = Legacy.Open(directory.Path))
                if (L48Index.IndexWriter.IsLocked(d)) L48Index.IndexWriter.Unlock(d);
        }

        // Deletes the documents holding the term; returns how many.
        public int Delete(Term term)
        {
            writer = IndexWriter.Opened(path);
            if (writer == null) writer = own = new IndexWriter(path, new Analysis.Standard.StandardAnalyzer(), false);
            int n;
            using (var r = L48Index.DirectoryReader.Open(writer.Inner, true))
                n = new L48Search.IndexSearcher(r).Search(new L48Search.TermQuery(term.Inner), 1).TotalHits;
            writer.Inner.DeleteDocuments(term.Inner);
            return n;
        }

        // Commits the deletions, as 1.4's Close did.
        public void Close()
        {
            if (own != null) own.Close();
            else if (writer?.Inner != null) writer.Inner.Commit();
            writer = own = null;
        }
    }
}
