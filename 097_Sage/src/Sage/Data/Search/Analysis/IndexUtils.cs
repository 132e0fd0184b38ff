/*
 * Default substitution pairs and stop words that IndexAnalyzer hands to a new IndexEngine when
 * none is given; the engine lower-cases both as they are added.
 */
using System.Collections.Generic;

namespace Sage.Data.Search.Analysis
{
    public static class IndexUtils
    {
        /// <summary>
        /// Single-letter keys only match through IndexFilter's initial rule: "N." becomes "north",
        /// while a bare "n" is one character and is dropped. Keys must be unique, since
        /// AddSubstitution uses Dictionary.Add.
        /// </summary>
        public static readonly KeyValuePair<string, string>[] Substitutions = {
                        new KeyValuePair<string,string>("n", "north"),
                        new KeyValuePair<string,string>("s", "south"),
                        new KeyValuePair<string,string>("e", "east"),
                        new KeyValuePair<string,string>("w", "west"),
                        new KeyValuePair<string,string>("dr", "drive"),
						new KeyValuePair<string,string>("st", "street"),
						new KeyValuePair<string,string>("ct", "court"),
						new KeyValuePair<string,string>("ln", "lane"),
						new KeyValuePair<string,string>("rd", "road"),
						new KeyValuePair<string,string>("ave", "avenue"),
						new KeyValuePair<string,string>("ste", "suite"),
						new KeyValuePair<string,string>("blvd", "boulevard")
					};


        /// <summary>
        /// The longest entry has five letters, so IsStopWord rejects any longer word before the set
        /// lookup.
        /// </summary>
        public static readonly string[] StopWords = {
            "an","as", "no","of","on","or","to", "is","it","in","at","up","by","and","are","but",   
            "for","not","the","was","into","such","that","then","they","this","will","with","their","there","these"                                     
        };
    }
}
