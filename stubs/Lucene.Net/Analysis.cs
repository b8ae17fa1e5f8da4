// Stand-in for Lucene.Net 1.4's analyzers (Analyzer, StandardAnalyzer), over Lucene.Net 4.8.
extern alias L48;
using L48Util = L48::Lucene.Net.Util;

namespace Lucene.Net.Analysis
{
    public abstract class Analyzer
    {
        internal abstract L48::Lucene.Net.Analysis.Analyzer Inner { get; }
    }
}

namespace Lucene.Net.Analysis.Standard
{
    public class StandardAnalyzer : Analyzer
    {
        /// <summary>
        /// Unlike 1.4's, 4.8's tokenizer splits e-mail addresses at the @.
        /// </summary>
        readonly L48::Lucene.Net.Analysis.Standard.StandardAnalyzer inner =
            new L48::Lucene.Net.Analysis.Standard.StandardAnalyzer(L48Util.LuceneVersion.LUCENE_48);
        internal override L48::Lucene.Net.Analysis.Analyzer Inner => inner;
    }
}
