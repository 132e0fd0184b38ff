/*
 * Reads a comma-separated text file into a two-dimensional string grid. ToArray reads the file
 * line by line and passes each line to CSVParser. It keeps the rows that have at least as many
 * fields as the first row. CSVParser runs a table-driven state machine: GetInputID classifies each
 * character and PerformAction either adds it to the current field, emits the field, or throws away
 * the whole line's fields. Each line is parsed on its own, so a quoted field cannot span lines.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.IO;

namespace Evdavia.NET.IO {
    public class CSV {
        public string[,] ToArray(string FileName) {
            ArrayList gridELm = new ArrayList();
            int colCount =0;
            string data;
            // Latin-1 reads each byte of a file without a byte order mark as the character of that
            // code, as UTF-7 did for the resource files' accented letters, but keeps "+" as it is.
            // A file with a byte order mark is read in the encoding the mark names.
            System.IO.StreamReader objStreamReader = new System.IO.StreamReader(FileName, System.Text.Encoding.GetEncoding(28591));

            ArrayList _listparsecsv;
            long RowCount=0;
            try
            {
                while ((data = objStreamReader.ReadLine())!= null)
                {
                    _listparsecsv = CSVParser(data);
                    if (RowCount==0)
                    {
                        colCount = _listparsecsv.Count;
                    }
                    // Rows with fewer fields than the first row are dropped. For example, with a
                    // three-field first row, a blank line parses as one empty field and is
                    // skipped. Longer rows are kept but cut to colCount columns below.
                    if (_listparsecsv.Count>=colCount)
                    {
                        gridELm.Add(_listparsecsv.Clone());
                        RowCount++;
                    }
                }
            }
            finally
            {
                if (objStreamReader != null)
                {
                    objStreamReader.Dispose();
                }
            }

            string[,] _gridStringArr = new string[gridELm.Count, colCount];
            long incctr = 0;
            foreach (ArrayList row in gridELm)
            {
                for (int x = 0; x < colCount; x++)
                {
                    
                   _gridStringArr[incctr, x] = (string)row[x];
                }
                incctr++;

            }

            return _gridStringArr;
        }
        private static ArrayList CSVParser(string strInputString) {
            int intPos = 0;
            int intLen;
            System.Text.StringBuilder strBuildElm = new StringBuilder();
            ArrayList alParsedCsv = new ArrayList();
            intLen = strInputString.Length;
            strBuildElm=strBuildElm.Append("");
            int intCurrState = 0;
            // Rows are states and columns are the inputs quote, comma, other and end of line.
            // States 0 and 1 read an unquoted field and 2 and 3 a quoted one. State 4 has just
            // seen a quote inside quotes. State 6 is the error state, which no later input leaves.
            int[][] intStates ={
                new int[4] {2, 0, 1, 5},
                new int[4] {6, 0, 1, 5},
                new int[4] {4, 3, 3, 6},
                new int[4] {4, 3, 3, 6},
                new int[4] {2, 8, 6, 7},
                new int[4] {5, 5, 5, 5},
                new int[4] {6, 6, 6, 6},
                new int[4] {5, 5, 5, 5},
                new int[4] {0,0,0,0}
            };

            intPos = 0;
            while (intPos < intLen) {
                // Tracing "a""b": the opening quote leads to state 2 and is not stored. Then a and
                // a quote are appended. The next quote returns to state 2 without being stored, so
                // the pair leaves one quote. Then b and the closing quote are appended.
                intCurrState = intStates[intCurrState][GetInputID(strInputString[intPos])];
                PerformAction(ref  intCurrState, strInputString[intPos], ref strBuildElm, ref alParsedCsv);

                intPos++;
            }

            // At end of line, an empty line or a trailing comma adds an empty field, and an
            // unclosed quote leads to the error state.
            intCurrState = intStates[intCurrState][3];
            PerformAction(ref  intCurrState, '\0', ref strBuildElm, ref alParsedCsv);

            return alParsedCsv;
        }

        private static int GetInputID(char chrInput) {
            if (chrInput == '"')
                return 0;
            else if (chrInput == ',')
                return 1;
            else
                return 2;
        }

        /// <summary>
        /// States 7 and 8 remove the closing quote that was appended on entering state 4, then emit
        /// the field. They set state 5 or 0 themselves, so their table rows are never used. State 6
        /// clears the fields parsed so far, so x"y gives an empty list.
        /// </summary>
        private static void PerformAction(ref int intCurrState, char chrInputChar, ref StringBuilder strElem, ref ArrayList alParsedCsv) {
            string strCsvElm = null;

            switch (intCurrState) {
                case 0:
                    strCsvElm = strElem.ToString();
                    alParsedCsv.Add(strCsvElm);
                    strElem = new StringBuilder();
                    break;

                case 1:
                case 3:
                case 4:
                    strElem.Append(chrInputChar);
                    break;

                case 5:
                    strCsvElm = strElem.ToString();
                    alParsedCsv.Add(strCsvElm);
                    break;

                case 6:
                    alParsedCsv.Clear();
                    break;

                case 7:
                    strElem.Remove(strElem.Length - 1, 1);
                    strCsvElm = strElem.ToString();
                    alParsedCsv.Add(strCsvElm);
                    strElem = new StringBuilder();
                    intCurrState = 5;
                    break;

                case 8:
                    strElem.Remove(strElem.Length - 1, 1);
                    strCsvElm = strElem.ToString();
                    alParsedCsv.Add(strCsvElm);
                    strElem = new StringBuilder();
                    intCurrState = 0;
                    break;
            }
        }

    }
}
