/*
 * Passes a string through clsBlowfish.EncryptString and writes the result as decimal character
 * codes separated by semicolons. Unscramble splits that list back into characters and passes them
 * to DecryptString. Each code is offset by its zero-based position, so the two private helpers
 * must stay exact inverses.
 */
using System;
using Microsoft.VisualBasic;

namespace Evdavia.NET.Publishing
{
    class CAsciiScrambler
    {
        public string Scramble(string value, string key)
        {
            var blowfish = new clsBlowfish();
            var scrambledString = blowfish.EncryptString(value, key, false, 10);
            return StringToASCStreamString(scrambledString);
        }

        public string Unscramble(string value, string key)
        {
            var blowfish = new clsBlowfish();
            return blowfish.DecryptString(ASCStreamStringToString(value), key, false);
        }

        private string StringToASCStreamString(string DataString)
        {
            int I = 0;
            string BuildString = null;
            int theASC = 0;
            // Mid and Len count from 1, so the offset is I - 1. For example, "AB" gives 65+0 and
            // 66+1, which produces "65;67". An empty input never enters the loop and returns null.
            for (I = 1; I <= Strings.Len(DataString); I++)
            {
                theASC = Strings.Asc(Strings.Mid(DataString, I, 1));
                theASC = theASC + (I - 1);
                BuildString = BuildString + Convert.ToString(theASC);
                if (I != Strings.Len(DataString))
                {
                    BuildString = BuildString + ";";
                }
            }
            return BuildString;
        }

        private string ASCStreamStringToString(string DataString)
        {
            int I = 0;
            string BuildString = null;
            string[] AscList = null;
            int theIter = 0;
            AscList = Strings.Split(DataString, ";", -1, CompareMethod.Text);
            theIter = 0;
            for (I = Information.LBound(AscList, 1); I <= Information.UBound(AscList, 1); I++)
            {
                // Subtracts the same positional offset that StringToASCStreamString added, so
                // "65;67" decodes to 65 and 66, which is "AB".
                BuildString = BuildString + Strings.Chr(int.Parse(AscList[I]) - theIter).ToString();
                theIter = theIter + 1;
            }
            return BuildString;
        }
    }
}
