using System;

namespace Sage.Data.Search.Analysis
{
    public enum WordClass
    {
        /// <summary>
        /// NULL class, generally indicating error state.
        /// </summary>
        Null,
        /// <summary>
        /// Alpha word class, containing zero or more non-whitspace punctuation 
        /// and one or more alphabetic characters.
        /// </summary>
        Alpha,
        /// <summary>
        /// Numeric word class, containing zero or more non-whitespace punctuation
        /// and one or more numeric (0-9) characters.
        /// </summary>
        Numeric,
        /// <summary>
        /// Mixed word class, containing zero or more non-whitespace punctuation
        /// and some combination of alphanumeric characters.
        /// </summary>
        Mixed
    }

    public static class IndexWordClass
    {
        /// <summary>
        /// Examines token character buffer and returns determined word class type.
        /// </summary>
        /// <param name="value">Character buffer to examine.</param>
        /// <param name="length">Length of character buffer.</param>
        /// <returns>Type enumerator indicating buffer word class type.</returns>
        public static WordClass Examine(char[] value, int length)
        {
            if (length == 0)
            {
                return WordClass.Null;
            }
            // Examples: "oak" is Alpha and "1234" is Numeric. "4b" and "-5" are Mixed, because a
            // token starting with neither a letter nor a digit is Mixed at once.
            var result = Char.IsLetter(value[0])
                ? WordClass.Alpha
                : Char.IsDigit(value[0])
                    ? WordClass.Numeric
                    : WordClass.Mixed;

            // If it didn't match one of the three simple classes, we currently defer 
            // a specific characterization and call it out as a mixed token word class.
            if (result == WordClass.Mixed)
            {
                return result;
            }

            // First character was a alphabetic or numeric character so
            // we address the rest of the characters in the buffer.
            for (var index = 1; index < length; ++index)
            {
                // After a letter every character must be a letter, and after a digit every
                // character a digit. Any other character, punctuation included, makes the token
                // Mixed, so "800-123-4567" is Mixed.
                if (!(result == WordClass.Alpha
                    ? Char.IsLetter(value[index])
                    : Char.IsDigit(value[index])))
                {
                    return WordClass.Mixed;
                }
            }

            return result;
        }
    }
}
