// Stands in for Iveonik.Stemmers, the Snowball stemmers for .NET (not served). Only what
// 025_KeyWords' WordStemmer calls: IStemmer.Stem and the stemmers of the languages it picks.
// The stemming is handed on to the Snowball stemmers of the served package
// Lucene.Net.Analysis.Common; Czech, which Snowball lacks, to its light CzechStemmer.
using Lucene.Net.Tartarus.Snowball;
using Ext = Lucene.Net.Tartarus.Snowball.Ext;

namespace Iveonik.Stemmers
{
    public interface IStemmer
    {
        string Stem(string s);
    }

    // Runs one word through a Snowball program and returns the stem.
    public abstract class SnowballStemmer : IStemmer
    {
        private readonly SnowballProgram m_program;

        protected SnowballStemmer(SnowballProgram program)
        {
            m_program = program;
        }

        public string Stem(string s)
        {
            m_program.SetCurrent(s);
            m_program.Stem();
            return m_program.Current;
        }
    }

    public class EnglishStemmer : SnowballStemmer { public EnglishStemmer() : base(new Ext.EnglishStemmer()) { } }
    public class GermanStemmer : SnowballStemmer { public GermanStemmer() : base(new Ext.GermanStemmer()) { } }
    public class FrenchStemmer : SnowballStemmer { public FrenchStemmer() : base(new Ext.FrenchStemmer()) { } }
    public class SpanishStemmer : SnowballStemmer { public SpanishStemmer() : base(new Ext.SpanishStemmer()) { } }
    public class ItalianStemmer : SnowballStemmer { public ItalianStemmer() : base(new Ext.ItalianStemmer()) { } }
    public class DutchStemmer : SnowballStemmer { public DutchStemmer() : base(new Ext.DutchStemmer()) { } }
    public class FinnishStemmer : SnowballStemmer { public FinnishStemmer() : base(new Ext.FinnishStemmer()) { } }
    public class RomanianStemmer : SnowballStemmer { public RomanianStemmer() : base(new Ext.RomanianStemmer()) { } }
    public class RussianStemmer : SnowballStemmer { public RussianStemmer() : base(new Ext.RussianStemmer()) { } }

    public class CzechStemmer : IStemmer
    {
        private readonly Lucene.Net.Analysis.Cz.CzechStemmer m_stemmer = new Lucene.Net.Analysis.Cz.CzechStemmer();

        public string Stem(string s)
        {
            char[] buffer = s.ToCharArray();
            int len = m_stemmer.Stem(buffer, buffer.Length);
            return new string(buffer, 0, len);
        }
    }
}
