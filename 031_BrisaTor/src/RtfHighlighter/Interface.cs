using System;
using System.Collections.Generic;
using System.Threading;

namespace RtfHighlighter
{
    using BrisaTor.TextHighlighter;

    [System.Runtime.InteropServices.ComVisible(true)]
    [System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)]
    public class Interface
    {
        #region application interface methods
        
        // apply some pre-defined highlights
        // to apply custom highlights use HighlightC
        public void Highlight(string text, string termscsv, out string highlighted)
        {            
            // The colour index and the seeded generator are reset on every call, so the same term
            // list always gets the same formats in the same order, whatever the earlier calls
            // were.
            m_iCrtColorIdx = 0;
            m_oRandom = new Random(0);


            // The second argument false marks only the matched span of each hit, not the whole
            // word that contains it.
            GenericHighlighter oHl = new GenericHighlighter(
                new RtfHighlightCreator(),
                false
                );
            // Throws if termscsv is null, because the split runs before any check.
            highlighted = oHl.applyHighlight(text, getRandomColored(termscsv));
        }

        // apply the custom highlights
        // terms - 2d array of terms, each term has the form: {term (string), bold (0/1), fore color red (0-255), fore color green, fore color blue, back color red, back color green, back color blue }
        public void HighlightC(string text, string[][] terms, out string highlighted)
        {
            // Terms are keyed by their trimmed lowercase form; a later row for a term already seen
            // is ignored, so the first definition wins.
            Dictionary<string, GenericHighlightTerm> termsDict = new Dictionary<string, GenericHighlightTerm>();
            GenericHighlighter oHl = new GenericHighlighter(new RtfHighlightCreator(), false);
            System.Drawing.Color fcolor = System.Drawing.Color.Black;
            System.Drawing.Color bcolor = System.Drawing.Color.White;
            int r = 0, g = 0, b = 0;
            string term = "";
            bool bold = false;

            // Each row must hold at least eight entries, or the index lookups throw; values
            // outside 0-255 make Color.FromArgb throw an ArgumentException.
            foreach (string[] tdef in terms)
            {
                // Unlike the CSV path, an empty term is not skipped here and is still sent to the
                // searcher.
                term = tdef[0].Trim().ToLower();
                if (!termsDict.ContainsKey(term))
                {
                    bold = Convert.ToInt32(tdef[1]) != 0;

                    r = Convert.ToInt32(tdef[2]);
                    g = Convert.ToInt32(tdef[3]);
                    b = Convert.ToInt32(tdef[4]);
                    fcolor = System.Drawing.Color.FromArgb(r, g, b);

                    r = Convert.ToInt32(tdef[5]);
                    g = Convert.ToInt32(tdef[6]);
                    b = Convert.ToInt32(tdef[7]);
                    bcolor = System.Drawing.Color.FromArgb(r, g, b);

                    termsDict.Add(term, new GenericHighlightTerm(term, bold, fcolor, bcolor));
                }
            }

            highlighted = oHl.applyHighlight(text, termsDict);
        }

        #endregion

        #region utility methods

        // given a csv string of terms, return a dictionary of terms mapped to diferrent formats
        private Dictionary<string, GenericHighlightTerm> getRandomColored(string termscsv)
        {
            // Example: " Help, help ,,x" gives the keys "help" and "x"; the duplicate and the
            // empty entry are dropped.
            string[] terms = termscsv.Split(new char[]{','});

            Dictionary<string, GenericHighlightTerm> termsDict = new Dictionary<string, GenericHighlightTerm>();
            string term;

            foreach (string t in terms)
            {
                term = t.Trim().ToLower();
                if (!String.IsNullOrEmpty(term) && !termsDict.ContainsKey(term))
                {
                    termsDict.Add(term, getUniqueFormatted(term));
                }

            }
            return termsDict;
        }
        
        // colors to use instead of random generated ones
        // randomly generated colors are sometimes chosen with tone-on-tone
        // or too light, to get around the pre-defined colors will be used
        // first but random colors will be the user once all these are used
        private List<GenericHighlightTerm> UniqueFormats()
        {
            // Double-checked creation: the unlocked test skips the mutex once the static list
            // exists, and the test is repeated inside the lock for threads that were waiting.
            if (m_oFormats == null)
            {
                // gain exclusive lock
                m_oFormatsCreate.WaitOne();       

                try
                {   
                    // perhaps some other thread created them in the meantime ?
                    if(m_oFormats == null)
                    {
                        // create the formats
                        List<GenericHighlightTerm> oFormats = new List<GenericHighlightTerm>();

                        // The term text is empty here; getUniqueFormatted copies only the bold
                        // flag and colours into a new term, so this shared list itself is never
                        // changed.
                        oFormats.Add(new GenericHighlightTerm("", true, System.Drawing.Color.Black, System.Drawing.Color.FromArgb(172, 230,198))); //greenish
                        oFormats.Add(new GenericHighlightTerm("", true, System.Drawing.Color.Black, System.Drawing.Color.FromArgb(241, 250,86))); //yellowish
                        oFormats.Add(new GenericHighlightTerm("", true, System.Drawing.Color.Black, System.Drawing.Color.FromArgb(224, 177,214))); //pinkish
                        oFormats.Add(new GenericHighlightTerm("", true, System.Drawing.Color.Black, System.Drawing.Color.FromArgb(255, 102,102))); //redish
                                                                       
                        oFormats.Add(new GenericHighlightTerm("", true, System.Drawing.Color.Black, System.Drawing.Color.FromArgb(114, 248, 90))); //greenish
                        oFormats.Add(new GenericHighlightTerm("", true, System.Drawing.Color.White, System.Drawing.Color.FromArgb( 88, 88, 250))); //blueish
   
                        oFormats.Add(new GenericHighlightTerm("", true, System.Drawing.Color.White, System.Drawing.Color.FromArgb(  7,177, 16))); //green
                        oFormats.Add(new GenericHighlightTerm("", true, System.Drawing.Color.White, System.Drawing.Color.FromArgb(185,  0,  0))); //red
                        oFormats.Add(new GenericHighlightTerm("", true, System.Drawing.Color.White, System.Drawing.Color.FromArgb(126,137,  0))); //greenish yellow
                        oFormats.Add(new GenericHighlightTerm("", true, System.Drawing.Color.White, System.Drawing.Color.FromArgb(135,  0,115))); //violet
                        oFormats.Add(new GenericHighlightTerm("", true, System.Drawing.Color.White, System.Drawing.Color.FromArgb( 46, 50,90))); // blue
                        oFormats.Add(new GenericHighlightTerm("", true, System.Drawing.Color.White, System.Drawing.Color.FromArgb( 58, 87, 49))); //green gray

                        oFormats.Add(new GenericHighlightTerm("", true, System.Drawing.Color.White, System.Drawing.Color.Black)); // all black
                        oFormats.Add(new GenericHighlightTerm("", true, System.Drawing.Color.FromArgb(140,  0,  0), System.Drawing.Color.White)); //dark red
                        oFormats.Add(new GenericHighlightTerm("", true, System.Drawing.Color.FromArgb(0, 140,  0), System.Drawing.Color.White)); // dark green
                        oFormats.Add(new GenericHighlightTerm("", true, System.Drawing.Color.FromArgb(0, 0, 140), System.Drawing.Color.White)); // dark blue

                        oFormats.Add(new GenericHighlightTerm("", true, System.Drawing.Color.FromArgb(140, 140, 0), System.Drawing.Color.White)); // dark yellow
                        oFormats.Add(new GenericHighlightTerm("", true, System.Drawing.Color.FromArgb(140,  0, 140), System.Drawing.Color.White)); // dark violet
                        oFormats.Add(new GenericHighlightTerm("", true, System.Drawing.Color.FromArgb( 0, 140,  140), System.Drawing.Color.White)); // dark turquoise
                        oFormats.Add(new GenericHighlightTerm("", true, System.Drawing.Color.FromArgb(22, 250, 153), System.Drawing.Color.FromArgb(136, 0, 0)));
                        oFormats.Add(new GenericHighlightTerm("", true, System.Drawing.Color.White, System.Drawing.Color.FromArgb(0, 184, 184)));

                        // Publishing happens only after the list is complete, so a thread that
                        // sees a non-null value without the lock never gets a half-filled list.
                        m_oFormats = oFormats;
                    }
                
                }
                finally
                {
                    // release lock
                    m_oFormatsCreate.ReleaseMutex();
                }
                
            }
            return m_oFormats;
        }

        /// <summary>
        /// The first 20 terms of a call get the preset formats in list order; after that, formats
        /// come from getRandomFormat and may repeat.
        /// </summary>
        private GenericHighlightTerm getUniqueFormatted(string term)
        {
            // no uniqueness garanty after second loop
            GenericHighlightTerm oFormat = null;

            // first find all unique formats
            if (m_iCrtColorIdx < UniqueFormats().Count)
            {
              // The post-increment moves the cursor on, so each preset format is used at most once
              // per call.
              oFormat = UniqueFormats()[m_iCrtColorIdx++];
            }
            //then get random      
            else
            {
              oFormat = getRandomFormat();
            }

            // A new term is returned so the hit list and term text are never attached to the
            // shared preset entry.
            return new GenericHighlightTerm(term, oFormat.bBold, oFormat.oForeColor, oFormat.oBackColor);
        }

        // return a formatting with randomly chosen colors,
        // either foreground or background is guaranteed to be sufficiently different
        // than black or white
        private GenericHighlightTerm getRandomFormat()
        {

          // Random formats are always bold, like the presets.
          bool bold = true;

          // get a kind of random color
          // difference brightness is used
          System.Drawing.Color fc = System.Drawing.Color.Black;
          System.Drawing.Color bc = System.Drawing.Color.Black;

          // 60 is a good number to avoid tone-on-tone or toe-to-toe combinations
          for (int dlimit = 0; dlimit < 60; )
          {
            fc = getRandomColor();
            bc = getRandomColor();

            // Example: black (0) against white (255*0.241 + 255*0.691 + 255*0.068 = 255) gives
            // 255, which ends the loop.
            dlimit = Math.Abs(getBrightness(fc) - getBrightness(bc));
          }
          
          return new GenericHighlightTerm("", bold, fc, bc);
        }

        private System.Drawing.Color getRandomColor()
        {
          // Random.Next's upper bound is exclusive, so each channel falls in 0-254.
          return System.Drawing.Color.FromArgb(m_oRandom.Next(0,255), m_oRandom.Next(0,255), m_oRandom.Next(0,255));
        }

        /* use different weights for different colors than Color.GetBrightness to get a more personalized result */
        private int getBrightness(System.Drawing.Color oColor)
        {
          // The weights add up to 1.0, so the result stays in 0-255 and is truncated toward zero.
          return (int)(oColor.R * 0.241f + oColor.G * 0.691f + oColor.B * 0.068f );
        }

        #endregion

        #region class variables
        
        // only compute once and share results across threads
        private static List<GenericHighlightTerm> m_oFormats = null;
        // mutex used to create synchronized share of the m_oFormats
        private System.Threading.Mutex m_oFormatsCreate = new System.Threading.Mutex();

        // next color to assign
        private int m_iCrtColorIdx = 0;
         // to have consistent random results for the same input
        private Random m_oRandom;

        #endregion
    }
}
