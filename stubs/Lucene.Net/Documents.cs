// Stand-in for Lucene.Net 1.4's Document and the Field factories (Text, Keyword, UnStored),
// over Lucene.Net 4.8's TextField and StringField.
extern alias L48;
using System.IO;
using L48Doc = L48::Lucene.Net.Documents;

namespace Lucene.Net.Documents
{
    public class Document
    {
        internal readonly L48Doc.Document Inner;
        public Document() { Inner = new L48Doc.Document(); }
        internal Document(L48Doc.Document d) { Inner = d; }
        public void Add(Field field) => Inner.Add(field.Inner);
        public string Get(string name) => Inner.Get(name);
    }

    public class Field
    {
        internal readonly L48Doc.Field Inner;
        Field(L48Doc.Field f) { Inner = f; }

        // Stored, indexed, tokenized.
        public static Field Text(string name, string value) =>
            new Field(new L48Doc.TextField(name, value, L48Doc.Field.Store.YES));
        // Indexed, tokenized, not stored (the reader is read when the document is added).
        public static Field Text(string name, TextReader value) =>
            new Field(new L48Doc.TextField(name, value));
        // Stored, indexed, not tokenized.
        public static Field Keyword(string name, string value) =>
            new Field(new L48Doc.StringField(name, value, L48Doc.Field.Store.YES));
        // Indexed, tokenized, not stored.
        public static Field UnStored(string name, string value) =>
            new Field(new L48Doc.TextField(name, value, L48Doc.Field.Store.NO));
    }
}
