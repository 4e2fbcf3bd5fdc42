/*
 * Produces random filler text by drawing entries from m_words and writing them into one
 * StringBuilder per instance. GetRandomText runs one pass per paragraph and picks a sentence count
 * with m_rand.Next(minSentences, maxSentences + 1), so the upper bound is inclusive: with 2 and 4,
 * Next(2, 5) returns 2, 3 or 4. BuildSentences picks each word count the same way and calls
 * BuildSentence, which appends the finished sentence to m_randomText. The static Random gives
 * every instance one shared sequence. A minimum above maximum + 1 makes Next throw
 * ArgumentOutOfRangeException, and zero paragraphs returns an empty string.
 */
using System;
using System.Text;

namespace GarroNex
{
    /*CLASSS GENERATING RANDOM SENTENCES, SO YOU'LL HAVE TO FIGURE OUT THE RANDOM TEXT TYPE*/
    public class RandomText
    {
        // -> member variables
        System.Text.StringBuilder m_randomText;
        /// <summary>
        /// Some entries repeat, so those words are picked more often than the others.
        /// </summary>
        private string[] m_words = {global::A.W.A(168369),
global::A.W.A(168380),
global::A.W.A(168391),
global::A.W.A(168402),
global::A.W.A(168409),
global::A.W.A(168418),
global::A.W.A(168441),
global::A.W.A(168462),
global::A.W.A(168471),
global::A.W.A(168476),
global::A.W.A(168495),
global::A.W.A(168506),
global::A.W.A(168515),
global::A.W.A(168526),
global::A.W.A(168545),
global::A.W.A(168556),
global::A.W.A(168462),
global::A.W.A(168575),
global::A.W.A(168594),
global::A.W.A(168601),
global::A.W.A(168614),
global::A.W.A(156300),
global::A.W.A(168625),
global::A.W.A(168634),
global::A.W.A(168653),
global::A.W.A(168668),
global::A.W.A(168594),
global::A.W.A(168691),
global::A.W.A(168700),
global::A.W.A(168709),
global::A.W.A(168718),
global::A.W.A(168733),
global::A.W.A(19740),
global::A.W.A(168402),
global::A.W.A(168409),
global::A.W.A(168746),
global::A.W.A(168759),
global::A.W.A(168556),
global::A.W.A(168772),
global::A.W.A(168781),
global::A.W.A(168786),
global::A.W.A(168797),
global::A.W.A(168812),
global::A.W.A(168829),
global::A.W.A(156300),
global::A.W.A(168844),
global::A.W.A(168857),
global::A.W.A(168864),
global::A.W.A(168877),
global::A.W.A(168890),
global::A.W.A(168905),
global::A.W.A(168781),
global::A.W.A(168914),
global::A.W.A(168625),
global::A.W.A(168929),
global::A.W.A(168545),
global::A.W.A(168594),
global::A.W.A(168942),
global::A.W.A(168864),
global::A.W.A(168545),
global::A.W.A(168959),
global::A.W.A(168970),
global::A.W.A(168506),
global::A.W.A(168985),
global::A.W.A(169006),
global::A.W.A(168601),
global::A.W.A(169019),
global::A.W.A(169036),
global::A.W.A(169055),
global::A.W.A(169062),
global::A.W.A(168462),
global::A.W.A(169069),
global::A.W.A(169082),
global::A.W.A(169101),
global::A.W.A(169112),
global::A.W.A(169129),
global::A.W.A(169138),
global::A.W.A(168515),
global::A.W.A(169145),
global::A.W.A(169036),
global::A.W.A(168985),
global::A.W.A(168700),
global::A.W.A(169158),
global::A.W.A(169165),
global::A.W.A(169178),
global::A.W.A(169189),
global::A.W.A(168441),
global::A.W.A(168545),
global::A.W.A(168634),
global::A.W.A(168545),
global::A.W.A(169198),
global::A.W.A(156300),
global::A.W.A(168959),
global::A.W.A(168594),
global::A.W.A(169221),
global::A.W.A(168495),
global::A.W.A(168594),
global::A.W.A(169240),
global::A.W.A(169247),
global::A.W.A(169069),
global::A.W.A(168864),
global::A.W.A(169262),
global::A.W.A(169271),
global::A.W.A(169282),
global::A.W.A(169297),
global::A.W.A(169304),
global::A.W.A(168781),
global::A.W.A(169317),
global::A.W.A(168402),
global::A.W.A(168409),
global::A.W.A(169330),
global::A.W.A(168759),
global::A.W.A(169343),
global::A.W.A(168718),
global::A.W.A(168772),
global::A.W.A(168985),
global::A.W.A(168733),
global::A.W.A(169348),
global::A.W.A(168864),
global::A.W.A(169367),
global::A.W.A(169378),
global::A.W.A(169019),
global::A.W.A(169393),
global::A.W.A(169402),
global::A.W.A(169413),
global::A.W.A(169432),
global::A.W.A(169449),
global::A.W.A(169466),
global::A.W.A(169471),
global::A.W.A(169484),
global::A.W.A(169489),
global::A.W.A(168668),
global::A.W.A(168556),
global::A.W.A(168772),
global::A.W.A(168506),
global::A.W.A(168746),
global::A.W.A(169502),
global::A.W.A(168506),
global::A.W.A(169145),
global::A.W.A(168857),
global::A.W.A(169502),
global::A.W.A(169517),
global::A.W.A(168476),
global::A.W.A(168709),
global::A.W.A(169528),
global::A.W.A(169547),
global::A.W.A(169570),
global::A.W.A(168959),
global::A.W.A(169129),
global::A.W.A(169593),
global::A.W.A(169608),
global::A.W.A(168402),
global::A.W.A(168409),
global::A.W.A(169282),
global::A.W.A(168844),
global::A.W.A(169619),
global::A.W.A(169466),
global::A.W.A(169630),
global::A.W.A(169641),
global::A.W.A(169082),
global::A.W.A(169650),
global::A.W.A(169663),
global::A.W.A(168985),
global::A.W.A(168402),
global::A.W.A(168409),
global::A.W.A(168515),
global::A.W.A(168781),
global::A.W.A(168369),
global::A.W.A(168929),
global::A.W.A(169678),
global::A.W.A(169343),
global::A.W.A(168700),
global::A.W.A(168864),
global::A.W.A(168864),
global::A.W.A(169221),
global::A.W.A(169693),
global::A.W.A(168495),
global::A.W.A(169138),
global::A.W.A(168812),
global::A.W.A(168864),
global::A.W.A(169198),
global::A.W.A(168594),
global::A.W.A(169708),
global::A.W.A(169062),
global::A.W.A(169719),
global::A.W.A(169736),
global::A.W.A(169745),
global::A.W.A(169471),
global::A.W.A(168718),
global::A.W.A(168614),
global::A.W.A(168594),
global::A.W.A(169756),
global::A.W.A(168462),
global::A.W.A(168797),
global::A.W.A(169062),
global::A.W.A(168668),
global::A.W.A(169466),
global::A.W.A(169240),
global::A.W.A(169062),
global::A.W.A(168959),
global::A.W.A(169650),
global::A.W.A(169769),
global::A.W.A(169138),
global::A.W.A(169786),
global::A.W.A(168691),
global::A.W.A(168829),
global::A.W.A(169650),
global::A.W.A(168864),
global::A.W.A(19740),
global::A.W.A(168614),
global::A.W.A(169367),
global::A.W.A(169593),
global::A.W.A(169101),
global::A.W.A(168441),
global::A.W.A(168959),
global::A.W.A(168471),
global::A.W.A(168772),
global::A.W.A(168418),
global::A.W.A(169547),
global::A.W.A(168471),
global::A.W.A(156300),
global::A.W.A(168691),
global::A.W.A(168545),
global::A.W.A(169805),
global::A.W.A(169413),
global::A.W.A(169769),
global::A.W.A(169816),
global::A.W.A(168594),
global::A.W.A(169178),
global::A.W.A(169831),
global::A.W.A(169836),
global::A.W.A(169502),
global::A.W.A(169845),
global::A.W.A(19740),
global::A.W.A(169343),
global::A.W.A(169860),
global::A.W.A(169019),
global::A.W.A(168594),
global::A.W.A(168844),
global::A.W.A(168471),
global::A.W.A(169630),
global::A.W.A(168890),
global::A.W.A(169221),
global::A.W.A(169297),
global::A.W.A(169343),
global::A.W.A(169860),
global::A.W.A(169831),
global::A.W.A(168929),
global::A.W.A(169873),
global::A.W.A(169062),
global::A.W.A(169882),
global::A.W.A(169891),
global::A.W.A(169914),
global::A.W.A(169165),
global::A.W.A(169933),
global::A.W.A(169942),
global::A.W.A(169891),
global::A.W.A(168545),
global::A.W.A(168718),
global::A.W.A(169953),
global::A.W.A(169547),
global::A.W.A(169062),
global::A.W.A(169006),
global::A.W.A(168594),
global::A.W.A(169484),
global::A.W.A(169966),
global::A.W.A(169933),
global::A.W.A(169977),
global::A.W.A(168625),
global::A.W.A(169994),
global::A.W.A(169914),
global::A.W.A(169484),
global::A.W.A(169502),
global::A.W.A(169831),
global::A.W.A(168877),
global::A.W.A(170005),
global::A.W.A(168829),
global::A.W.A(169528),
global::A.W.A(169966),
global::A.W.A(169138),
global::A.W.A(170005),
global::A.W.A(168797),
global::A.W.A(170018),
global::A.W.A(169069),
global::A.W.A(168495),
global::A.W.A(169786),
global::A.W.A(169977),
global::A.W.A(168653),
global::A.W.A(169432),
global::A.W.A(168959),
global::A.W.A(169282),
global::A.W.A(169977),
global::A.W.A(168418),
global::A.W.A(168614),
global::A.W.A(169432),
global::A.W.A(169036),
global::A.W.A(170031),
global::A.W.A(170050),
global::A.W.A(170055),
global::A.W.A(170070),
global::A.W.A(170079),
global::A.W.A(170090),
global::A.W.A(170099),
global::A.W.A(170108),
global::A.W.A(170119),
global::A.W.A(170132),
global::A.W.A(170141),
global::A.W.A(170150),
global::A.W.A(170161),
global::A.W.A(170176),
global::A.W.A(170185),
global::A.W.A(170198),
global::A.W.A(170211),
global::A.W.A(170220),
global::A.W.A(170235),
global::A.W.A(170244),
global::A.W.A(170253),
global::A.W.A(170264),
global::A.W.A(170277),
global::A.W.A(170290),
global::A.W.A(170299),
global::A.W.A(170314),
global::A.W.A(170329),
global::A.W.A(170340),
global::A.W.A(170351),
global::A.W.A(170366),
global::A.W.A(170379),
global::A.W.A(170392),
global::A.W.A(170401),
global::A.W.A(170410),
global::A.W.A(170423),
global::A.W.A(170436),
global::A.W.A(170449),
global::A.W.A(170458),
global::A.W.A(170469),
global::A.W.A(170480),
global::A.W.A(170493),
global::A.W.A(170506),
global::A.W.A(170517),
global::A.W.A(170530),
global::A.W.A(170545),
global::A.W.A(170558),
global::A.W.A(170567),
global::A.W.A(170580),
global::A.W.A(170591),
global::A.W.A(170602),
global::A.W.A(170615),
global::A.W.A(170626),
global::A.W.A(170637),
global::A.W.A(170648),
global::A.W.A(170661),
global::A.W.A(170670),
global::A.W.A(170683),
global::A.W.A(170696),
global::A.W.A(170707),
global::A.W.A(170716),
global::A.W.A(170729),
global::A.W.A(170742),
global::A.W.A(170753),
global::A.W.A(170766),
global::A.W.A(170785),
global::A.W.A(170796),
global::A.W.A(170805),
global::A.W.A(170814),
global::A.W.A(170823),
global::A.W.A(170836),
global::A.W.A(170847),
global::A.W.A(170862),
global::A.W.A(170871),
global::A.W.A(170882),
global::A.W.A(170895),
global::A.W.A(170904),
global::A.W.A(170919),
global::A.W.A(170932),
global::A.W.A(170941),
global::A.W.A(170958),
global::A.W.A(170973),
global::A.W.A(170982),
global::A.W.A(170993),
global::A.W.A(171006),
global::A.W.A(171017),
global::A.W.A(171030),
global::A.W.A(171043),
global::A.W.A(171056),
global::A.W.A(171067),
global::A.W.A(171078),
global::A.W.A(171091),
global::A.W.A(171110),
global::A.W.A(171123),
global::A.W.A(171140),
global::A.W.A(171153),
global::A.W.A(171162),
global::A.W.A(171171),
global::A.W.A(171184),
global::A.W.A(171193),
global::A.W.A(171210),
global::A.W.A(171223),
global::A.W.A(171232)
};


        /* construction */

        public RandomText()
        {
            // One buffer per instance. Every public Get call clears it first, so an instance must
            // not be shared across threads.
            m_randomText = new System.Text.StringBuilder();
        }



        /* private members */
        private static System.Random m_rand = new System.Random();

        /// <summary>
        /// General method to return some random text as a string
        /// </summary>
        /// <param name="numberParagraphs">number of paragraphs to return (1..n)</param>
        /// <param name="minSentences">minimum number of sentences in a paragraph</param>
        /// <param name="maxSentences">maximum number of sentences in a paragraph</param>
        /// <param name="minWords">minimum number of words per sentence</param>
        /// <param name="maxWords">maximum number of words per sentence</param>
        /// <returns></returns>
        public string GetRandomText(int numberParagraphs,
            int minSentences, int maxSentences, int minWords, int maxWords)
        {
            // init
            m_randomText.Length = 0;

            // build each paragraph
            for (int p = 0; p < numberParagraphs; p++)
            {
                // get random number of sentences
                int nSentences = m_rand.Next(minSentences, maxSentences + 1);

                // use sentence method to manage cap and punctuation
                this.BuildSentences(nSentences, minWords, maxWords);

                // add a new line after sentence
                if (p < numberParagraphs - 1)
                    m_randomText.Append(global::A.W.A(168359));
            }

            // return text
            return m_randomText.ToString();
        }

        /// <summary>
        /// Get a return some sentences.
        /// </summary>
        /// <param name="nWords">number of words in the one sentence to build</param>
        /// <returns></returns>
        public string GetRandomSentence(int nWords)
        {
            // init
            m_randomText.Length = 0;

            // add content
            this.BuildSentence(nWords);

            // return string
            return m_randomText.ToString();
        }





        /* private methods */

        private void BuildSentences(int nSentences,
            int minWords, int maxWords)
        {
            // build content
            for (int nSentence = 0; nSentence < nSentences; nSentence++)
            {
                // word count is random
                int nWords = m_rand.Next(minWords, maxWords + 1);
                // Sentences are appended back to back, with nothing between them except what the
                // end text adds.
                this.BuildSentence(nWords);
            }
        }

        /// <summary>
        /// Picks nWords entries with m_rand.Next(m_words.Length), which returns 0 to Length - 1, so
        /// an entry listed k times among n entries has a k/n chance on each pick. After the end
        /// text is added, char.ToUpper changes only the first character, using the current culture,
        /// and Substring(1) keeps the rest as it is. With nWords of zero or less the loop adds
        /// nothing, so s holds only the end text, and s[0] relies on that text being non-empty.
        /// </summary>
        private void BuildSentence(int nWords)
        {
            // build sentence
            System.Text.StringBuilder sentence =
                new System.Text.StringBuilder();
            // Words are picked uniformly and with repeats, each followed by the separator, which
            // Trim removes at the end.
            for (int nWord = 0; nWord < nWords; nWord++)
                sentence.Append(m_words[m_rand.Next(m_words.Length)])
                    .Append(global::A.W.A(21020));

            // cap and add the punctuation
            string s = sentence.ToString().Trim() + global::A.W.A(168364);
            // Capitalizes only the first character of the sentence.
            s = char.ToUpper(s[0]) + s.Substring(1);

            // append to text content
            m_randomText.Append(s);
        }




        /* properties */
        /// <summary>
        /// Return the current string
        /// </summary>
        public string Content
        {
            // Returns the text from the most recent Get call without changing it.
            get
            {
                // Before any Get call the buffer is new, so this returns an empty string. ToString
                // builds a new string on each call, so a later Get does not change a string
                // already returned here.
                return m_randomText.ToString();
            }
        }
    }//end of class
}//end of namespace
