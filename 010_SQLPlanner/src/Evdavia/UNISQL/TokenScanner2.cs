/*
 * Turns a SQL string into a list of ISQLEater objects in three passes. Scan walks the text once.
 * It reads quoted, bracketed, date and number literals whole, and otherwise buffers characters
 * until the buffer equals an entry of the lstTokens table whose follow-character check passes; it
 * then joins NOT, whitespace and LIKE. Parse builds one eater per token, merges runs of whitespace
 * and unknown pieces, unwraps bracket and double-quote literals, and converts the first argument
 * of DATEPART and DATEADD. All tables and lists are static and shared by every instance; Parse
 * calls Setup, which fills the tables once and empties the token list each call, before Scan.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Text;
using Evdavia.UNISQL.SQL_Token_Types.Database;
using Evdavia.UNISQL.SQL_Token_Types.Functions;
using Evdavia.UNISQL.SQL_Token_Types.Keywords;
using Evdavia.UNISQL.SQL_Token_Types.NonSQLFunctions;
using SQL_Planner;
using SQL_Planner.Interfaces;
using SQL_Planner.SQL_Token_Types.Aggregate_Functions;
using SQL_Planner.SQL_Token_Types.Keywords;
using SQL_Planner.SQL_Token_Types.Literals;
using SQL_Planner.SQL_Token_Types.Unknown;
using STAR = Evdavia.UNISQL.SQL_Token_Types.Database.STAR;

namespace Evdavia.UNISQL
{
	/// <summary>
	/// Holds no instance state: Parse is the public entry point and reads and writes only the
	/// static fields below.
	/// </summary>
	public class TokenScanner2
	{
		/// <summary>
		/// Ids stored in TokenInfo.TokenID. Scan's follow-character checks branch on the keyword,
		/// function, data type and comparator ids, while Parse picks the eater to create from the
		/// Type field instead.
		/// </summary>
		const int TOKEN_WS = 0;
		const int TOKEN_KEYWORD = 1;
		const int TOKEN_FUNCTION = 2;
		const int TOKEN_SEPARATOR = 3;
		const int TOKEN_COMPARATOR = 4;
		const int TOKEN_OPERATOR = 5;
		const int TOKEN_OPENROUNDBRACKET = 7;
		const int TOKEN_CLOSEROUNDBRACKET = 8;
		const int TOKEN_PERIOD = 9;
		const int TOKEN_DATATYPE = 10;
		const int TOKEN_ODBC_ESCAPESEQUENCE = 11;
		const int TOKEN_ACCESSDATE = 12;
		const int TOKEN_DQUOT_STRING = 13;
		const int TOKEN_SQUOT_STRING = 14;
		const int TOKEN_SQUAREBRACKET_STRING = 15;
		const int TOKEN_WHOLENUMBER = 16;
		const int TOKEN_DECIMALNUMBER = 17;
		const int TOKEN_WILDCARDSTAR = 18;
		const int TOKEN_UNKNOWN = 19;
		/// <summary>
		/// Membership sets, of which only the keys are consulted and whose values are always 0.
		/// Setup puts CR, LF, tab and space in the first and the ASCII digits 0 to 9 in the second;
		/// before Setup runs both are empty, so every character tests false.
		/// </summary>
		static Dictionary<char, int> _lstWhiteSpace = new Dictionary<char, int>();
		static Dictionary<char, int> _lstDigits = new Dictionary<char, int>();
		static Hashtable _ht = new Hashtable();

		/// <summary>
		/// Maps literal text to a token id and eater type. Scan tries entries in insertion order,
		/// and the first one with the buffer's length, the same text and a passing follow check
		/// wins. Order therefore decides between duplicate texts such as LEFT and RIGHT, which are
		/// entered once as keyword and once as function.
		/// </summary>
		static List<KeyValuePair<string, Token>> lstTokens = new List<KeyValuePair<string, Token>>();
		static Dictionary<string, string> htokens = new Dictionary<string, string>();
		static List<string> lstOut = new List<string>();
		/// <summary>
		/// Scan's output for the current call: Setup clears it, Scan appends to it and then
		/// replaces it with the NOT LIKE-joined list, and Parse reads it.
		/// </summary>
		static List<TokenInfo> lstOutTokens = new List<TokenInfo>();
		static List<Array> lstOutTokens2 = new List<Array>();
		static List<int> lstTokenLengths = new List<int>();
		
		static string stringToCheck = "";

		/// <summary>
		/// Set at the end of Setup so the tables are filled once; filling them again would make
		/// Dictionary.Add and Hashtable.Add throw on the keys already present.
		/// </summary>
		static bool alreadysetup = false;

		/// <summary>
		/// Only the four characters added by Setup count, so any other whitespace character is
		/// scanned as an ordinary character.
		/// </summary>
		static bool IsWhiteSpace(char c)
		{
			return _lstWhiteSpace.ContainsKey(c);
		}

		/// <summary>
		/// Only ASCII 0 to 9 count as digits, so a number literal can only start with one of these.
		/// </summary>
		static bool IsDigit(char c)
		{
			return _lstDigits.ContainsKey(c);
		}

		/// <summary>
		/// True for whitespace and the characters , ( ) + - / * = &lt; &gt; and period, the points
		/// where a buffered unknown word ends. Quote, bracket, # and brace characters are not in
		/// the set, so once a word has started they are buffered into it.
		/// </summary>
		static bool IsUnknownBufferingStopChar(char c)
		{
			return IsWhiteSpace(c) || c == Convert.ToChar(",") || c == Convert.ToChar(",") || c == Convert.ToChar("(") || c == Convert.ToChar(")") || c == Convert.ToChar("+") || c == Convert.ToChar("-") || c == Convert.ToChar("/") || c == Convert.ToChar("*") || c == Convert.ToChar("=") || c == Convert.ToChar("<") || c == Convert.ToChar(">") || c == Convert.ToChar(".");
		}

		/// <summary>
		/// Uses a single character buffer, chList. Literal readers start only while it is empty;
		/// any other character is appended, and after each append the buffer is compared with every
		/// table entry of the same length. A match emits a token and empties the buffer, while a
		/// word that reaches a stop character unmatched is emitted as an UNKOWNWord. Inner loops
		/// advance i themselves and leave it on the last character consumed, so the outer i++ moves
		/// on to the next one.
		/// </summary>
		static void Scan(string toscan)
		{
			bool bMatched = false;
			stringToCheck = toscan;
			int numType = 0;
			// One builder serves every branch; the literal readers and the unknown-word flushes
			// reset Length to 0 before filling it.
			StringBuilder sb = new StringBuilder();
			List<char> chList = new List<char>();

			sb = new StringBuilder();
			for (int i = 0; i < toscan.Length; i++)
			{
				// Double-quoted text is copied up to and including the next double quote, with no
				// escape handling. If the text ends first, the token keeps what was read but is
				// retyped UNKOWNWord.
				if (chList.Count == 0 && toscan[i] == Convert.ToChar("\""))
				{
					bool MatchedFinalQuote = false;

					sb.Length = 0;
					sb.Append(toscan[i]);
					i++;
					for (; i < toscan.Length; i++)
					{
						sb.Append(toscan[i]);
						if (toscan[i] == Convert.ToChar("\""))
						{
							MatchedFinalQuote = true;
							break;
						}
					}
					// At this point i is the index of the closing quote, or the text length when
					// none was found; both positions are derived from it.
					lstOutTokens.Add(new TokenInfo{Token = sb.ToString(), TokenID = TOKEN_DQUOT_STRING, StartPos = i - sb.Length,
						EndPos = i, Type = typeof(DoubleQuoteStringLiteral)});
					if (!MatchedFinalQuote)
					{
						lstOutTokens[lstOutTokens.Count - 1].Type = typeof(UNKOWNWord);
					}
				}
				//single quote strings
				else if (chList.Count == 0 && toscan[i] == Convert.ToChar("'"))
				{
					bool MatchedFinalQuote = false;
					sb.Length = 0;
					sb.Append(toscan[i]);
					i++;
					for (; i < toscan.Length; i++)
					{
						sb.Append(toscan[i]);
						if (toscan[i] == Convert.ToChar("'"))
						{
							bool bAcceptMatch = true;
							// A quote directly followed by another quote is an escaped quote: both
							// are kept and reading goes on, so 'it''s' stays one token with the
							// doubled quote intact. The bound test stops the look-ahead from
							// reading past the end when a quote is the last character.
							if ((i < toscan.Length - 1) && (toscan[i + 1] == Convert.ToChar("'")))
							{
								sb.Append(toscan[i + 1]);
								i++;
								bAcceptMatch = false;
							}
							if (bAcceptMatch)
							{
								MatchedFinalQuote = true;
								break;
							}
						}
					}
					lstOutTokens.Add(new TokenInfo{Token = sb.ToString(), TokenID = TOKEN_SQUOT_STRING, StartPos = i - sb.Length, EndPos = i, Type = typeof(SingleQuoteStringLiteral)});
					if (!MatchedFinalQuote)
					{
						lstOutTokens[lstOutTokens.Count - 1].Type = typeof(UNKOWNWord);
					}
				}
				else if (chList.Count == 0 && toscan[i] == Convert.ToChar("["))
				{
					// A bracketed name runs to the first closing bracket; a closing bracket inside
					// the name cannot be escaped.
					bool MatchedFinalQuote = false;
					sb.Length = 0;
					sb.Append(toscan[i]);
					i++;
					for (; i < toscan.Length; i++)
					{
						sb.Append(toscan[i]);
						if (toscan[i] == Convert.ToChar("]"))
						{
							MatchedFinalQuote = true;
							break;
						}
					}
					lstOutTokens.Add(new TokenInfo{Token = sb.ToString(), TokenID = TOKEN_SQUAREBRACKET_STRING, StartPos = i - sb.Length,
						EndPos = i, Type = typeof(SquareBracketStringLiteral)});
					if (!MatchedFinalQuote)
					{
						lstOutTokens[lstOutTokens.Count - 1].Type = typeof(UNKOWNWord);
					}
				}
                //access date
                else if (chList.Count == 0 && toscan[i] == Convert.ToChar("#"))
                {
                    // A #...# date is read like the bracket case but typed ACCESSDateLiteral. Its
                    // TokenID is the bracket-string id, so only the Type tells the two apart, and
                    // Parse chooses eaters by Type.
                    bool MatchedFinalQuote = false;
                    sb.Length = 0;
                    sb.Append(toscan[i]);
                    i++;
                    for (; i < toscan.Length; i++)
                    {
                        sb.Append(toscan[i]);
                        if (toscan[i] == Convert.ToChar("#"))
                        {
                            MatchedFinalQuote = true;
                            break;
                        }
                    }
                    lstOutTokens.Add(new TokenInfo { Token = sb.ToString(), TokenID = TOKEN_SQUAREBRACKET_STRING, StartPos = i - sb.Length,
						EndPos = i, Type = typeof(ACCESSDateLiteral)});
                    if (!MatchedFinalQuote)
                    {
                        lstOutTokens[lstOutTokens.Count - 1].Type = typeof(UNKOWNWord);
                    }
                }
                //odbc dates
                else if (chList.Count == 0 && toscan[i] == Convert.ToChar("{"))
                {
                    // A brace block runs to the first closing brace. It is typed ODBCDateLiteral,
                    // or ODBCTimestampLiteral when it starts with {ts in any letter case.
                    bool MatchedFinalQuote = false;
                    sb.Length = 0;
                    sb.Append(toscan[i]);
                    i++;
                    for (; i < toscan.Length; i++)
                    {
                        sb.Append(toscan[i]);
                        if (toscan[i] == Convert.ToChar("}"))
                        {
                            MatchedFinalQuote = true;
                            break;
                        }
                    }
                    lstOutTokens.Add(new TokenInfo { Token = sb.ToString(), TokenID = TOKEN_SQUAREBRACKET_STRING, StartPos = i - sb.Length,
						EndPos = i, Type = typeof(ODBCDateLiteral)});
                    if (lstOutTokens[lstOutTokens.Count - 1].Token.StartsWith("{ts", StringComparison.CurrentCultureIgnoreCase))
                    {
                        lstOutTokens[lstOutTokens.Count - 1].Type = typeof(ODBCTimestampLiteral);
                    }
                    // This check comes after the timestamp retyping, so an unclosed block ends as
                    // UNKOWNWord even when it starts with {ts.
                    if (!MatchedFinalQuote)
                    {
                        lstOutTokens[lstOutTokens.Count - 1].Type = typeof(UNKOWNWord);
                    }
                }
                else if (chList.Count == 0 && IsDigit(toscan[i]))
				{
					sb.Length = 0;
					sb.Append(toscan[i]);
					numType = 0; //wholenumber
					i++;
					for (; i < toscan.Length; i++)
					{
						if (IsDigit(toscan[i]))
						{
							sb.Append(toscan[i]);
						}
						else if (toscan[i] == '.')
						{
							if (numType == 0) //not a decimal yet
							{
								//make sure it is a decimal
								//ie needs a number after the ie 3.333
								if(i + 1 < toscan.Length)
								{
									if(IsDigit(toscan[i + 1]))
									{
										sb.Append(toscan[i]);
										numType = 1; //new type is decimal number
										continue;
									}
									//otherwise just set i back one, 3. is not decimal, just 3
									i--;
									break;

								}
								//otherwise set i back one and just break
								//this is the case where they typed 3.
								//which isnt a decimal
								i--;
								break;
							}
							//otherwise set i back 1
							//3.332.322232
							i--;
							break;
						}
						else
						{
							// Any other character ends the number, and stepping back leaves it for
							// the outer loop to scan. A number that runs to the end of the text
							// leaves the loop with i equal to the length, so no step back is
							// needed there.
							i--;
							break;
						}
					}
					// Whole and decimal numbers share the NumberLiteral type and differ only by
					// TokenID.
					lstOutTokens.Add(new TokenInfo{Token = sb.ToString(), TokenID = (numType == 1 ? TOKEN_DECIMALNUMBER : TOKEN_WHOLENUMBER),
						StartPos = i - sb.Length, EndPos = i, Type = typeof(NumberLiteral)});
					
				}
				else
				{
					//check for star token
					if (chList.Count == 0 && toscan[i] == Convert.ToChar("*") && (i + 1) != toscan.Length && lstOutTokens.Count != 0)
					{
						// A star is a wildcard only with an empty buffer, a character after it
						// (which also makes toscan[i + 1] safe to read) and an earlier token that
						// is whitespace, a period, a comma or an open bracket. After an open
						// bracket it must be followed by a closing one, as in COUNT(*); otherwise
						// by whitespace or a comma, as in SELECT * FROM. Any other star, including
						// one that ends the text, falls through to the * entry and becomes an
						// Operator.
						if (lstOutTokens[lstOutTokens.Count - 1].Type == typeof(WhiteSpace) || 
						    lstOutTokens[lstOutTokens.Count - 1].Type == typeof(Period) ||
						    lstOutTokens[lstOutTokens.Count - 1].Type == typeof(Comma) ||
							lstOutTokens[lstOutTokens.Count-1].Type == typeof(OpenRoundBracket))
						{
							//additional check for count(*), and if this is last then no need for any whitespace
							if (lstOutTokens[lstOutTokens.Count - 1].Type == typeof(OpenRoundBracket))
							{
								if (toscan[i + 1] == Convert.ToChar(")"))
								{
									lstOutTokens.Add(new TokenInfo {Token = "*", TokenID = TOKEN_WILDCARDSTAR, StartPos = i - 1, EndPos = i, Type = typeof(STAR)});
									// The continue skips buffering and table matching, so the star
									// is not also emitted as an Operator.
									continue;
								}
							}
							else
							{
								//ensure the right char is whitespace or , so we dont conflict with the mult operator
								if (IsWhiteSpace(toscan[i+1]) || toscan[i+1] == Convert.ToChar(","))
								{
									lstOutTokens.Add(new TokenInfo {Token = "*", TokenID = TOKEN_WILDCARDSTAR, StartPos = i - 1, EndPos = i, Type = typeof(STAR)});
									continue;
								}
							}
						}
					}
					//accumulate any unknown type into a character buffer
					//once we find a character that stops the unknown buffering
					//dump the accumulated unknown buffer into a TokenInfo structure
					if((chList.Count > 1 || (chList.Count == 1 && !IsUnknownBufferingStopChar(chList[0]))) && IsUnknownBufferingStopChar(toscan[i]))
					{
						// Flushes when the buffer holds a word (two or more characters, or a
						// single character that is not itself a stop character) and the current
						// character is a stop character. A single buffered stop character is kept
						// so it can grow into a two-character entry: a held-back < followed by >
						// becomes <> rather than being flushed.
						sb.Length = 0;
						for(int ax = 0; ax < chList.Count; ax++)
						{
							sb.Append(chList[ax]);
						}
						lstOutTokens.Add(new TokenInfo{Token = sb.ToString(), TokenID = TOKEN_UNKNOWN, StartPos = i - sb.Length, EndPos = i, Type = typeof(UNKOWNWord)});
						chList.Clear();
					}
					chList.Add(toscan[i]);
					// The buffer is compared only with entries of the same length, character by
					// character, ignoring case in the current culture. A rejection uses continue
					// to try the remaining entries, so a word that fails one entry's follow check
					// can still match a later entry with the same text.
					for (int z = 0; z < lstTokens.Count; z++)
					{
						bMatched = false;
						//if token length is not the same as possible match length...no point is
						//matching then
						if (lstTokens[z].Key.Length == chList.Count)
						{
							bMatched = true;
							for (int h = 0; h < chList.Count; h++)
							{
								if (String.Compare(chList[h].ToString(), lstTokens[z].Key[h].ToString(), StringComparison.CurrentCultureIgnoreCase) != 0)
								{
									bMatched = false;
									break;
								}
							}
							//if we found a substr match then is it a whole word match...
							if (bMatched)
							{
								// A function is accepted only when an open bracket follows
								// immediately, so COUNT with a space before its bracket is not
								// matched and is flushed as an unknown word at the space. NOW is
								// also accepted at the end of the text or before a comma or
								// whitespace.
								if (lstTokens[z].Value.TokenID == TOKEN_FUNCTION)
								{
									if(lstTokens[z].Value.Type == typeof(NOW))
									{
										//NOW may stand at the end, or be followed by "(", "," or whitespace
										if (!(toscan.Length <= i + 1 || toscan[i + 1] == Convert.ToChar("(") || toscan[i + 1] == Convert.ToChar(",") || IsWhiteSpace(toscan[i+1])))
										{
											bMatched = false;
											continue;
										}
                                    }
									//we want possible functions as long as they are followed by "("
									else if (toscan.Length <= i + 1 || toscan[i + 1] != '(')
									{
										bMatched = false;
										continue;
									}
								}
								//is part of word or part of other operator or ...
								if (bMatched)
								{
									// A keyword needs whitespace or the end of the text after it,
									// which stops prefixes from matching. In INNER the buffer IN
									// matches the IN entry but N follows, so scanning goes on
									// until INNER itself matches; ORDERS passes OR and ORDER and
									// ends as an unknown word. END is also accepted before a
									// closing bracket or a comma, and a keyword rejected here,
									// such as LEFT before a bracket, can still match its later
									// function entry.
									if (lstTokens[z].Value.TokenID == TOKEN_KEYWORD && toscan.Length > i + 1 && !IsWhiteSpace(toscan[i + 1]))
									{
										//special exception for keyword end - often times we do END)
										if (!(lstTokens[z].Value.Type == typeof(END) && (toscan[i + 1] == Convert.ToChar(")") || toscan[i + 1] == Convert.ToChar(","))))
										{
											bMatched = false;
											continue;
										}

									}
								}

								if (bMatched)
								{
									// A data type needs whitespace, a closing bracket or the end
									// of the text after it, so in CHAR(10) the CHAR is rejected
									// and flushed as an unknown word at the bracket. NUMERIC is
									// also accepted directly before an open bracket.
									if (lstTokens[z].Value.TokenID == TOKEN_DATATYPE)
									{
										//up till here, still dont know if it has matched full data type token
										if (toscan.Length > i + 1 && !IsWhiteSpace(toscan[i + 1]) && toscan[i + 1] != Convert.ToChar(")"))
										{
											//probably part of a function/field name..numeric(...
											//important to include the bracking otherwise we will break aggregate functions like SUM, COUNT...and NUMERIC()
											if (!(lstTokens[z].Value.Type == typeof(Evdavia.UNISQL.SQL_Token_Types.DataTypes.NUMERIC) && toscan.Length > i + 1 && toscan[i + 1] == Convert.ToChar("(")))
											{
												bMatched = false;
												continue;
											}
										}
									}
								}
								if (bMatched)
								{
									// The < is rejected before > or =, and > before =, so the
									// buffer grows into the two-character entries <>, <= and >=.
									// The = entry has no such check.
									if (lstTokens[z].Value.TokenID == TOKEN_COMPARATOR)
									{
										//get past like statement like AND LIST <>'sometext'
										//need to totally bail from this if statement for optimal performance
										if (toscan.Length > i + 1 && toscan[i] == Convert.ToChar("<"))
										{
											if (toscan[i + 1] == Convert.ToChar(">") || toscan[i + 1] == Convert.ToChar("="))
											{
												bMatched = false;
												continue;
											}
										}
										//ignore >= aswell
										if (toscan.Length > i + 1 && toscan[i] == Convert.ToChar(">") && toscan[i + 1] == Convert.ToChar("="))
										{
											bMatched = false;
											continue;
										}
                                    }
								}
								//if we were successfull with it, break out!
								if (bMatched)
								{
									// The token text is the table key, not the source text, so
									// matched entries come out in the table's spelling whatever
									// the query's letter case. The buffer is then emptied and the
									// entry loop stops at this first accepted entry.
									lstOutTokens.Add(new TokenInfo{Token = lstTokens[z].Key, TokenID = lstTokens[z].Value.TokenID, StartPos = i - sb.Length, EndPos = i, Type = lstTokens[z].Value.Type});
									chList.Clear();
									break;
								}// end if bMatched
							}// end if for substr match
						}// end if for possiblematch
					}//end for loop for tokens
				}
			}//end for loop chars for string

			//if we got to the end of the sql statement and we didnt receive a full token
            //dump the buffer to an unknown token
            if (chList.Count > 0)
			{
                // A buffer still unmatched when the text ends becomes one final UNKOWNWord ending
                // at the text length.
                sb.Length = 0;
                for (int jx = 0; jx < chList.Count; jx++)
                {
                    sb.Append(chList[jx]);
                }
                lstOutTokens.Add(new TokenInfo {Token = sb.ToString(), TokenID = TOKEN_UNKNOWN, StartPos = toscan.Length - sb.Length, EndPos = toscan.Length,  Type = typeof(UNKOWNWord)});
                chList.Clear();
            }
            
			// This second pass joins NOT, a single whitespace token and the LIKE comparator into
			// one NOT LIKE comparator. Matched tokens carry the table key, so a lower-case not
			// like is joined too. Each whitespace character is its own token, so NOT followed by
			// two spaces and then LIKE stays as separate tokens.
			List<TokenInfo> lstOutTokens2 = new List<TokenInfo>();

			for (int i = 0; i < lstOutTokens.Count; i++)
			{
				TokenInfo ti1 = lstOutTokens[i];
                bool bFound = false;
                //now rejoin not like statements
				if (i <= lstOutTokens.Count - 3 && ti1.Type == typeof(NOT))
				{
					// The bound i <= Count - 3 guarantees that both look-ahead tokens exist.
					TokenInfo ti2 = lstOutTokens[i + 1];
					TokenInfo ti3 = lstOutTokens[i + 2];
					if (ti2.Type == typeof(WhiteSpace) && ti3.Type == typeof(Comparator) && ti3.Token == "LIKE")
					{
						bFound = true;
					}
				}
				if (bFound)
				{
					TokenInfo ti3 = lstOutTokens[i + 2];
					// The joined token runs from NOT's start to LIKE's end, and i then skips the
					// two absorbed tokens.
					lstOutTokens2.Add(new TokenInfo {Token = "NOT LIKE", TokenID = TOKEN_KEYWORD, StartPos = ti1.StartPos + 0, EndPos = ti3.EndPos, Type = typeof(Comparator)});
					i = i + 2;
				}
				else
				{
					lstOutTokens2.Add(ti1);
				}

			}

			// The local list replaces the static output that Parse reads next.
			lstOutTokens = lstOutTokens2;

		}

		/// <summary>
		/// Setup must run before Scan so that the tables are filled and the previous output is
		/// cleared. The eaters come back in source order after three passes: building the eaters,
		/// merging runs and unwrapping literals, then fixing up the DATEPART and DATEADD argument.
		/// </summary>
		public List<ISQLEater> Parse(string sql)
		{
			List<ISQLEater> lstOut = new List<ISQLEater>();
			List<ISQLEater> lstAte = new List<ISQLEater>();
			
			Setup();

			Scan(sql);

			// One eater is built per scanned token. The two quote-literal types are built with
			// constructor arguments; every other Type is created by reflection from its own
			// assembly, and one that is not an ISQLEater gives null from the as cast and fails on
			// the next line.
			foreach (TokenInfo ti in lstOutTokens)
			{
				ISQLEater qe = null;
				if (ti.Type == typeof(DoubleQuoteStringLiteral))
				{
					qe = new DoubleQuoteStringLiteral("");
				}
				else if (ti.Type == typeof(SingleQuoteStringLiteral))
				{
					qe = new SingleQuoteStringLiteral("''");
				}
				else
				{
					qe = ti.Type.Assembly.CreateInstance(ti.Type.FullName) as ISQLEater;
				}
				
				// The scanned text replaces whatever AtePortion the constructor set, and
				// OriginalBeforeEatPtr records the token's StartPos from Scan.
				qe.AtePortion = ti.Token;
				qe.AteResult = new EatResult();
				qe.AteResult.AtePortion = ti.Token;
				qe.AteResult.AteSomething = true;
				qe.AteResult.OriginalBeforeEatPtr = ti.StartPos; //just to refer to later
				lstOut.Add(qe);
			}


			// This pass concatenates consecutive UNKNOWNChar eaters into one UNKOWNWord and
			// consecutive WhiteSpace eaters into one WhiteSpaceSequence. The merged eater keeps
			// the AteResult of the run's first piece, so its OriginalBeforeEatPtr is the run's
			// start while AteResult.AtePortion stays that first piece: three spaces give an
			// AtePortion of three spaces but an AteResult.AtePortion of one.
			UNKOWNWord uk = null;
			WhiteSpaceSequence ws = null;
			foreach (ISQLEater eater in lstOut)
			{
				if (eater is UNKNOWNChar)
				{
					// Each branch closes any pending run of the other kind before extending its
					// own, so whitespace and unknown pieces never end up in the same run.
					if (ws != null) lstAte.Add(ws);
					ws = null;
					if (uk == null)
					{
						uk = new UNKOWNWord();
						uk.AtePortion = "";
						uk.AteResult = eater.AteResult;
					}
					uk.AtePortion += eater.AtePortion;
				}
				else if (eater is WhiteSpace)
				{
					if (uk != null) lstAte.Add(uk);
					uk = null;
					
					if (ws == null)
					{
						ws = new WhiteSpaceSequence();
						ws.AtePortion = "";
						ws.AteResult = eater.AteResult;
					}
					ws.AtePortion += eater.AtePortion;
				}
				else if (eater is SquareBracketStringLiteral)
				{
					// A bracket literal becomes a plain unknown word with its first and last
					// characters removed, so [Order Details] gives Order Details. Scan types an
					// unclosed bracket as UNKOWNWord, so an eater of this type always has both
					// delimiters to remove.
					if (uk != null) lstAte.Add(uk);
					uk = null;

					if (ws != null) lstAte.Add(ws);
					ws = null;
					
					UNKOWNWord newUk = new UNKOWNWord();
					newUk.AtePortion = eater.AtePortion.Remove(0, 1);
					newUk.AtePortion = newUk.AtePortion.Remove(newUk.AtePortion.Length - 1, 1);
					newUk.AteResult = eater.AteResult;
					lstAte.Add(newUk);
				}
				else if (eater.GetType() == typeof(DoubleQuoteStringLiteral))
				{
					// Double-quoted text is unwrapped the same way, with the quotes stripped into
					// an UNKOWNWord; this test compares the exact type rather than using is.
					if (uk != null) lstAte.Add(uk);
					uk = null;

					if (ws != null) lstAte.Add(ws);
					ws = null;
					
					UNKOWNWord newUk = new UNKOWNWord();
					newUk.AtePortion = eater.AtePortion.Remove(0, 1);
					newUk.AtePortion = newUk.AtePortion.Remove(newUk.AtePortion.Length - 1, 1);
					newUk.AteResult = eater.AteResult;
					lstAte.Add(newUk);
				}
				else
				{
					if (uk != null) lstAte.Add(uk); 
					uk = null;
					
					if (ws != null) lstAte.Add(ws);
					ws = null;
					
					lstAte.Add(eater);
				}
			}

			//join up any dateadd parts ie datepart(dd, ... into a single unit, functionname and opena and close brackets
			//remain, so things like GetAvailableFunctionNames is not screwed
			List<ISQLEater> lstTidyList = new List<ISQLEater>();
			// This third pass works as follows. After DATEPART or DATEADD, whitespace sequences
			// pass through without clearing the flags, the next open bracket sets bRightAfter, and
			// the unknown word after it is offered to the matching argument eater's TryEat. If
			// that eats something, the argument eater replaces the word. For example, DATEPART(dd,
			// col) yields DATEPART, the bracket and a DATEPART_DATEPARTARG for dd when TryEat
			// accepts it.
			bool bDateAdd = false;
			bool bDatePart = false;
			bool bRightAfter = false;
			bool bKeyWordFn = false;

			foreach (ISQLEater iq in lstAte)
			{
				if (iq.GetType() == typeof(DATEPART))
				{
					bDatePart = true;
					bKeyWordFn = true;
					lstTidyList.Add(iq);
					continue;
				}

				if (iq.GetType() == typeof(DATEADD))
				{
					bDateAdd = true;
					bKeyWordFn = true;
					lstTidyList.Add(iq);
					continue;
				}

				if (iq.GetType() == typeof(WhiteSpaceSequence))
				{
					lstTidyList.Add(iq);
					continue;
				}

				//will only occur right after a datepart or a dateadd...
				if (iq.GetType() == typeof(OpenRoundBracket) && bKeyWordFn)
				{
					lstTidyList.Add(iq);
					bRightAfter = true; //point where we know the next token after unkword will be the datepart arg
					continue;
				}

				// Only an unknown word qualifies: a number, a string or any other token after the
				// bracket reaches the else branch, which clears the flags and keeps the token as
				// it is.
				if (iq.GetType() == typeof(UNKOWNWord) && bRightAfter)
				{
					if (bDatePart)
					{
						DATEPART_DATEPARTARG ddpa = new DATEPART_DATEPARTARG();
						// The argument eater is fresh and is not given the word's AteResult here;
						// when TryEat reports nothing eaten, the original word is kept instead.
						if (ddpa.TryEat(iq.AtePortion).AteSomething)
						{
							lstTidyList.Add(ddpa);
						}
						else
						{
							lstTidyList.Add(iq);
						}
					}
					else if (bDateAdd)
					{
						DATEADD_DATEPARTARG dadda = new DATEADD_DATEPARTARG();
						if (dadda.TryEat(iq.AtePortion).AteSomething)
						{
							lstTidyList.Add(dadda);
						}
						else
						{
							lstTidyList.Add(iq);
						}
					}
					else
					{
						lstTidyList.Add(iq);
					}

					//reset
					bDateAdd = false; 
					bDatePart = false; 
					bRightAfter = false; 
					bKeyWordFn = false;
				}
				else
				{
					bDateAdd = false; 
					bDatePart = false; 
					bRightAfter = false; 
					bKeyWordFn = false;
					
					lstTidyList.Add(iq);
				}
				
			}

			return lstTidyList;
		}

		/// <summary>
		/// Clears the previous scan output on every call but fills the character sets and token
		/// table only on the first call. Table order matters, because Scan takes the first
		/// acceptable entry of a given length; this is how the keyword entries for LEFT and RIGHT
		/// are tried before their function entries.
		/// </summary>
		static void Setup()
		{
			lstOutTokens.Clear();

			if (alreadysetup) return;
			_lstWhiteSpace.Add(Convert.ToChar("\r"), 0);
			_lstWhiteSpace.Add(Convert.ToChar("\n"), 0);
			_lstWhiteSpace.Add(Convert.ToChar("\t"), 0);
			_lstWhiteSpace.Add(Convert.ToChar(" "), 0);

			
			foreach (char wschar in _lstWhiteSpace.Keys)
			{
				_ht.Add(wschar, 0);
			}

			_lstDigits.Add(Convert.ToChar("0"), 0);
			_lstDigits.Add(Convert.ToChar("1"), 0);
			_lstDigits.Add(Convert.ToChar("2"), 0);
			_lstDigits.Add(Convert.ToChar("3"), 0);
			_lstDigits.Add(Convert.ToChar("4"), 0);
			_lstDigits.Add(Convert.ToChar("5"), 0);
			_lstDigits.Add(Convert.ToChar("6"), 0);
			_lstDigits.Add(Convert.ToChar("7"), 0);
			_lstDigits.Add(Convert.ToChar("8"), 0);
			_lstDigits.Add(Convert.ToChar("9"), 0);
		
			//special characters
			lstTokens.Add(new KeyValuePair<string, Token>(" ", new Token{TokenID = TOKEN_WS, Type = typeof(WhiteSpace)}));
			// Each whitespace character is its own one-character entry, so Scan emits one
			// WhiteSpace token per character and Parse later merges the runs.
			lstTokens.Add(new KeyValuePair<string, Token>("\r", new Token{TokenID = TOKEN_WS, Type = typeof(WhiteSpace)}));
			lstTokens.Add(new KeyValuePair<string, Token>("\t", new Token{TokenID = TOKEN_WS, Type = typeof(WhiteSpace)}));
			lstTokens.Add(new KeyValuePair<string, Token>("\n", new Token{TokenID = TOKEN_WS, Type = typeof(WhiteSpace)}));
			lstTokens.Add(new KeyValuePair<string, Token>(",", new Token{TokenID = TOKEN_SEPARATOR, Type = typeof(Comma)}));
			
			//Operators
			lstTokens.Add(new KeyValuePair<string, Token>("+", new Token{TokenID = TOKEN_OPERATOR, Type = typeof(Operator)}));
			lstTokens.Add(new KeyValuePair<string, Token>("-", new Token{TokenID = TOKEN_OPERATOR, Type = typeof(Operator)}));
			// This entry catches any star that Scan's wildcard test rejects.
			lstTokens.Add(new KeyValuePair<string, Token>("*", new Token{TokenID = TOKEN_OPERATOR, Type = typeof(Operator)}));
			lstTokens.Add(new KeyValuePair<string, Token>("/", new Token{TokenID = TOKEN_OPERATOR, Type = typeof(Operator)}));

			//bracketting operators
			lstTokens.Add(new KeyValuePair<string, Token>("(", new Token{TokenID = TOKEN_OPENROUNDBRACKET, Type = typeof(OpenRoundBracket)}));
			lstTokens.Add(new KeyValuePair<string, Token>(")", new Token{TokenID = TOKEN_CLOSEROUNDBRACKET, Type = typeof(CloseRoundBracket)}));
			lstTokens.Add(new KeyValuePair<string, Token>(".", new Token{TokenID = TOKEN_PERIOD, Type = typeof(Period)}));
			
			
			//keywords
			lstTokens.Add(new KeyValuePair<string, Token>("SELECT", new Token{TokenID = TOKEN_KEYWORD, Type = typeof(SELECT)}));
			// Keyword entries are accepted only before whitespace or at the end of the text, and
			// END also before a closing bracket or a comma.
			lstTokens.Add(new KeyValuePair<string, Token>("TOP", new Token{TokenID = TOKEN_KEYWORD, Type = typeof(TOP)}));
			lstTokens.Add(new KeyValuePair<string, Token>("DISTINCT", new Token{TokenID = TOKEN_KEYWORD, Type = typeof(DISTINCT)}));
			lstTokens.Add(new KeyValuePair<string, Token>("FROM", new Token{TokenID = TOKEN_KEYWORD, Type = typeof(FROM)}));
			lstTokens.Add(new KeyValuePair<string, Token>("WHERE", new Token{TokenID = TOKEN_KEYWORD, Type = typeof(WHERE)}));
			lstTokens.Add(new KeyValuePair<string, Token>("GROUP", new Token{TokenID = TOKEN_KEYWORD, Type = typeof(GROUP)}));
			lstTokens.Add(new KeyValuePair<string, Token>("BY", new Token{TokenID = TOKEN_KEYWORD, Type = typeof(BY)}));
			lstTokens.Add(new KeyValuePair<string, Token>("HAVING", new Token{TokenID = TOKEN_KEYWORD, Type = typeof(HAVING)}));
			lstTokens.Add(new KeyValuePair<string, Token>("ORDER", new Token{TokenID = TOKEN_KEYWORD, Type = typeof(ORDER)}));
			lstTokens.Add(new KeyValuePair<string, Token>("ASC", new Token{TokenID = TOKEN_KEYWORD, Type = typeof(ASC)}));
			lstTokens.Add(new KeyValuePair<string, Token>("DESC", new Token{TokenID = TOKEN_KEYWORD, Type = typeof(DESC)}));
			lstTokens.Add(new KeyValuePair<string, Token>("AND", new Token{TokenID = TOKEN_KEYWORD, Type = typeof(AND)}));
			lstTokens.Add(new KeyValuePair<string, Token>("OR", new Token{TokenID = TOKEN_KEYWORD, Type = typeof(OR)}));
			lstTokens.Add(new KeyValuePair<string, Token>("FULL", new Token{TokenID = TOKEN_KEYWORD, Type = typeof(FULL)}));
			lstTokens.Add(new KeyValuePair<string, Token>("INNER", new Token{TokenID = TOKEN_KEYWORD, Type = typeof(INNER)}));
			lstTokens.Add(new KeyValuePair<string, Token>("OUTER", new Token{TokenID = TOKEN_KEYWORD, Type = typeof(OUTER)}));
			lstTokens.Add(new KeyValuePair<string, Token>("LEFT", new Token{TokenID = TOKEN_KEYWORD, Type = typeof(LEFT)}));
			lstTokens.Add(new KeyValuePair<string, Token>("RIGHT", new Token{TokenID = TOKEN_KEYWORD, Type = typeof(RIGHT)}));
			lstTokens.Add(new KeyValuePair<string, Token>("JOIN", new Token{TokenID = TOKEN_KEYWORD, Type = typeof(JOIN)}));
			lstTokens.Add(new KeyValuePair<string, Token>("ON", new Token{TokenID = TOKEN_KEYWORD, Type = typeof(ON)}));
			lstTokens.Add(new KeyValuePair<string, Token>("AS", new Token{TokenID = TOKEN_KEYWORD, Type = typeof(AS)}));
			lstTokens.Add(new KeyValuePair<string, Token>("CASE", new Token{TokenID = TOKEN_KEYWORD, Type = typeof(CASE)}));
			lstTokens.Add(new KeyValuePair<string, Token>("WHEN", new Token{TokenID = TOKEN_KEYWORD, Type = typeof(WHEN)}));
			lstTokens.Add(new KeyValuePair<string, Token>("THEN", new Token{TokenID = TOKEN_KEYWORD, Type = typeof(THEN)}));
			lstTokens.Add(new KeyValuePair<string, Token>("ELSE", new Token{TokenID = TOKEN_KEYWORD, Type = typeof(ELSE)}));
			lstTokens.Add(new KeyValuePair<string, Token>("END", new Token{TokenID = TOKEN_KEYWORD, Type = typeof(END)}));
			lstTokens.Add(new KeyValuePair<string, Token>("NOT", new Token {TokenID = TOKEN_KEYWORD, Type = typeof(NOT)}));
			
			//comparators
			lstTokens.Add(new KeyValuePair<string, Token>("=", new Token{TokenID = TOKEN_COMPARATOR, Type =  typeof(Comparator)}));
			// The two-character comparators are reached only because Scan rejects the
			// one-character < and > when = or > follows.
			lstTokens.Add(new KeyValuePair<string, Token>(">=", new Token{TokenID = TOKEN_COMPARATOR, Type = typeof(Comparator)}));
			lstTokens.Add(new KeyValuePair<string, Token>("<=", new Token{TokenID = TOKEN_COMPARATOR, Type = typeof(Comparator)}));
			lstTokens.Add(new KeyValuePair<string, Token>("<>", new Token{TokenID = TOKEN_COMPARATOR, Type = typeof(Comparator)}));
			lstTokens.Add(new KeyValuePair<string, Token>("<", new Token{TokenID = TOKEN_COMPARATOR, Type = typeof(Comparator)}));
			lstTokens.Add(new KeyValuePair<string, Token>(">", new Token{TokenID = TOKEN_COMPARATOR, Type = typeof(Comparator)}));
			// IN and LIKE have the Comparator type but the keyword id, so they need whitespace
			// after them. The NOT LIKE join checks for the Comparator type and the exact text
			// LIKE.
			lstTokens.Add(new KeyValuePair<string, Token>("IN", new Token{TokenID = TOKEN_KEYWORD, Type = typeof(Comparator)}));
			lstTokens.Add(new KeyValuePair<string, Token>("LIKE", new Token{TokenID = TOKEN_KEYWORD, Type = typeof(Comparator)}));
			
			//aggregates
			lstTokens.Add(new KeyValuePair<string, Token>("SUM", new Token {TokenID = TOKEN_FUNCTION, Type = typeof(SUM)}));
			// Function entries need an open bracket right after the name; NOW is also accepted at
			// the end of the text or before a comma or whitespace.
			lstTokens.Add(new KeyValuePair<string, Token>("AVG", new Token {TokenID = TOKEN_FUNCTION, Type = typeof(AVG)}));
			lstTokens.Add(new KeyValuePair<string, Token>("MIN", new Token {TokenID = TOKEN_FUNCTION, Type = typeof(MIN)}));
			lstTokens.Add(new KeyValuePair<string, Token>("MAX", new Token {TokenID = TOKEN_FUNCTION, Type = typeof(MAX)}));
			lstTokens.Add(new KeyValuePair<string, Token>("COUNT", new Token {TokenID = TOKEN_FUNCTION, Type = typeof(COUNT)}));
			
			//scalars
			lstTokens.Add(new KeyValuePair<string, Token>("SUBSTRING", new Token {TokenID = TOKEN_FUNCTION, Type = typeof(SUBSTRING)}));

			lstTokens.Add(new KeyValuePair<string, Token>("CONCAT", new Token {TokenID = TOKEN_FUNCTION, Type = typeof(CONCAT)}));
			lstTokens.Add(new KeyValuePair<string, Token>("COALESCE", new Token {TokenID = TOKEN_FUNCTION, Type = typeof(COALESCE)}));
			lstTokens.Add(new KeyValuePair<string, Token>("ISNULL", new Token {TokenID = TOKEN_FUNCTION, Type = typeof(ISNULL)}));
			
			//strings
			lstTokens.Add(new KeyValuePair<string, Token>("LOWER", new Token {TokenID = TOKEN_FUNCTION, Type = typeof(LOWER)}));
			lstTokens.Add(new KeyValuePair<string, Token>("UPPER", new Token {TokenID = TOKEN_FUNCTION, Type = typeof(UPPER)}));
			lstTokens.Add(new KeyValuePair<string, Token>("LTRIM", new Token {TokenID = TOKEN_FUNCTION, Type = typeof(LTRIM)}));
			lstTokens.Add(new KeyValuePair<string, Token>("RTRIM", new Token {TokenID = TOKEN_FUNCTION, Type = typeof(RTRIM)}));
			
			//casts
			lstTokens.Add(new KeyValuePair<string, Token>("TOLONG", new Token {TokenID = TOKEN_FUNCTION, Type = typeof(TOLONG)}));
			lstTokens.Add(new KeyValuePair<string, Token>("TOSTRING", new Token {TokenID = TOKEN_FUNCTION, Type = typeof(TOSTRING)}));
			lstTokens.Add(new KeyValuePair<string, Token>("TODECIMAL", new Token {TokenID = TOKEN_FUNCTION, Type = typeof(TODECIMAL)}));
			
			//datetime
			lstTokens.Add(new KeyValuePair<string, Token>("DATEPART", new Token {TokenID = TOKEN_FUNCTION, Type = typeof(SQL_Token_Types.Functions.DATEPART)}));
			lstTokens.Add(new KeyValuePair<string, Token>("DATEADD", new Token {TokenID = TOKEN_FUNCTION, Type = typeof(SQL_Token_Types.Functions.DATEADD)}));

            //math
            lstTokens.Add(new KeyValuePair<string, Token>("ABS", new Token { TokenID = TOKEN_FUNCTION, Type = typeof(SQL_Token_Types.Functions.ABS) }));
			lstTokens.Add(new KeyValuePair<string, Token>("SIGN", new Token {TokenID = TOKEN_FUNCTION, Type = typeof(SQL_Token_Types.Functions.SIGN)}));

			//conversion
			lstTokens.Add(new KeyValuePair<string, Token>("CAST", new Token {TokenID = TOKEN_FUNCTION, Type = typeof(CAST)}));

			//more datetime
            lstTokens.Add(new KeyValuePair<string, Token>("YEAR", new Token { TokenID = TOKEN_FUNCTION, Type = typeof(SQL_Token_Types.Functions.YEAR) }));
            lstTokens.Add(new KeyValuePair<string, Token>("MONTH", new Token { TokenID = TOKEN_FUNCTION, Type = typeof(SQL_Token_Types.Functions.MONTH) }));
            lstTokens.Add(new KeyValuePair<string, Token>("DAY", new Token { TokenID = TOKEN_FUNCTION, Type = typeof(SQL_Token_Types.Functions.DAY) }));
            lstTokens.Add(new KeyValuePair<string, Token>("GETDATE", new Token { TokenID = TOKEN_FUNCTION, Type = typeof(SQL_Token_Types.Functions.GETDATE) }));

            //numerical
            lstTokens.Add(new KeyValuePair<string, Token>("ROUND", new Token { TokenID = TOKEN_FUNCTION, Type = typeof(SQL_Token_Types.Functions.ROUND) }));

            //string extensions
            lstTokens.Add(new KeyValuePair<string, Token>("LEN", new Token { TokenID = TOKEN_FUNCTION, Type = typeof(SQL_Token_Types.Functions.LEN) }));
            lstTokens.Add(new KeyValuePair<string, Token>("CHARINDEX", new Token { TokenID = TOKEN_FUNCTION, Type = typeof(SQL_Token_Types.Functions.CHARINDEX) }));
            lstTokens.Add(new KeyValuePair<string, Token>("PATINDEX", new Token { TokenID = TOKEN_FUNCTION, Type = typeof(SQL_Token_Types.Functions.PATINDEX) }));
            lstTokens.Add(new KeyValuePair<string, Token>("REPLACE", new Token { TokenID = TOKEN_FUNCTION, Type = typeof(SQL_Token_Types.Functions.REPLACE) }));

            //manually screen for those identifiers that clash with non-sql unlikes...if we dont do this
            //and they occur after... publishers.name as Cbool or bestoffer = cbool(.. it will break
            //function.
            lstTokens.Add(new KeyValuePair<string, Token>("CBOOL", new Token { TokenID = TOKEN_FUNCTION, Type = typeof(CBOOL) }));
            lstTokens.Add(new KeyValuePair<string, Token>("CDATE", new Token { TokenID = TOKEN_FUNCTION, Type = typeof(Evdavia.UNISQL.SQL_Token_Types.NonSQLFunctions.CDATE) }));
            lstTokens.Add(new KeyValuePair<string, Token>("CINT", new Token { TokenID = TOKEN_FUNCTION, Type = typeof(CINT) }));
            lstTokens.Add(new KeyValuePair<string, Token>("CLNG", new Token { TokenID = TOKEN_FUNCTION, Type = typeof(CLNG) }));
            lstTokens.Add(new KeyValuePair<string, Token>("CSTR", new Token { TokenID = TOKEN_FUNCTION, Type = typeof(CSTR) }));
            lstTokens.Add(new KeyValuePair<string, Token>("IIF", new Token { TokenID = TOKEN_FUNCTION, Type = typeof(IIF) }));
            lstTokens.Add(new KeyValuePair<string, Token>("LCASE", new Token { TokenID = TOKEN_FUNCTION, Type = typeof(LCASE) }));
            // These are the second entries for LEFT and RIGHT: the keyword entries win before
            // whitespace, and these function entries win before an open bracket.
            lstTokens.Add(new KeyValuePair<string, Token>("LEFT", new Token { TokenID = TOKEN_FUNCTION, Type = typeof(SQL_Token_Types.Functions.LEFTFn) }));
            lstTokens.Add(new KeyValuePair<string, Token>("MID", new Token { TokenID = TOKEN_FUNCTION, Type = typeof(MID) }));
            lstTokens.Add(new KeyValuePair<string, Token>("NOW", new Token { TokenID = TOKEN_FUNCTION, Type = typeof(NOW) }));
            lstTokens.Add(new KeyValuePair<string, Token>("RIGHT", new Token { TokenID = TOKEN_FUNCTION, Type = typeof(SQL_Token_Types.Functions.RIGHTFn) }));
            lstTokens.Add(new KeyValuePair<string, Token>("UCASE", new Token { TokenID = TOKEN_FUNCTION, Type = typeof(UCASE) }));
			lstTokens.Add(new KeyValuePair<string, Token>("INSTR", new Token {TokenID = TOKEN_FUNCTION, Type = typeof(SQL_Token_Types.Functions.INSTR)}));

			//datatypes to use in cast
			lstTokens.Add(new KeyValuePair<string, Token>("BIGINT", new Token {TokenID = TOKEN_DATATYPE, Type = typeof(Evdavia.UNISQL.SQL_Token_Types.DataTypes.BIGINT)}));
			lstTokens.Add(new KeyValuePair<string, Token>("BIT", new Token { TokenID = TOKEN_DATATYPE, Type = typeof(Evdavia.UNISQL.SQL_Token_Types.DataTypes.BIT) }));
			lstTokens.Add(new KeyValuePair<string, Token>("CHAR", new Token { TokenID = TOKEN_DATATYPE, Type = typeof(Evdavia.UNISQL.SQL_Token_Types.DataTypes.CHAR) }));
			lstTokens.Add(new KeyValuePair<string, Token>("DATETIME", new Token { TokenID = TOKEN_DATATYPE, Type = typeof(Evdavia.UNISQL.SQL_Token_Types.DataTypes.DATETIME) }));
			lstTokens.Add(new KeyValuePair<string, Token>("DECIMAL", new Token { TokenID = TOKEN_DATATYPE, Type = typeof(Evdavia.UNISQL.SQL_Token_Types.DataTypes.DECIMAL) }));
			lstTokens.Add(new KeyValuePair<string, Token>("FLOAT", new Token { TokenID = TOKEN_DATATYPE, Type = typeof(Evdavia.UNISQL.SQL_Token_Types.DataTypes.FLOAT)   }));
			lstTokens.Add(new KeyValuePair<string, Token>("INT", new Token { TokenID = TOKEN_DATATYPE, Type = typeof(Evdavia.UNISQL.SQL_Token_Types.DataTypes.INT)}));
			lstTokens.Add(new KeyValuePair<string, Token>("MONEY", new Token { TokenID = TOKEN_DATATYPE, Type = typeof(Evdavia.UNISQL.SQL_Token_Types.DataTypes.MONEY) }));
			lstTokens.Add(new KeyValuePair<string, Token>("NCHAR", new Token { TokenID = TOKEN_DATATYPE, Type = typeof(Evdavia.UNISQL.SQL_Token_Types.DataTypes.NCHAR) }));
			lstTokens.Add(new KeyValuePair<string, Token>("NUMERIC", new Token { TokenID = TOKEN_DATATYPE, Type = typeof(Evdavia.UNISQL.SQL_Token_Types.DataTypes.NUMERIC) }));
			lstTokens.Add(new KeyValuePair<string, Token>("SMALLINT", new Token { TokenID = TOKEN_DATATYPE, Type = typeof(Evdavia.UNISQL.SQL_Token_Types.DataTypes.SMALLINT) }));
			lstTokens.Add(new KeyValuePair<string, Token>("TINYINT", new Token { TokenID = TOKEN_DATATYPE, Type = typeof(Evdavia.UNISQL.SQL_Token_Types.DataTypes.TINYINT) }));
			lstTokens.Add(new KeyValuePair<string, Token>("VARCHAR", new Token { TokenID = TOKEN_DATATYPE, Type = typeof(Evdavia.UNISQL.SQL_Token_Types.DataTypes.VARCHAR) }));
			// NULL is entered with the data type id, so it follows the data type rule: NULL
			// directly before a comma is rejected and flushed as an unknown word.
			lstTokens.Add(new KeyValuePair<string, Token>("NULL", new Token { TokenID = TOKEN_DATATYPE, Type = typeof(NULL)}));
			
			foreach (KeyValuePair<string, Token> kp in lstTokens)
			{
				lstTokenLengths.Add(kp.Key.Length);
			}

			// Set last, so the early return at the top takes effect only once every table has been
			// filled.
			alreadysetup = true;
		}
	}
}
