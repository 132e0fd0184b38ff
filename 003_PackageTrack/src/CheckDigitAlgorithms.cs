/*
 * Check-digit formulas behind the ICheckDigitAlgo wrappers; each gets the serial parser's digit
 * list and the parsed check digit and returns whether they agree.
 */
using System.Collections.Generic;
using System.Text;

namespace PackageTrack
{
    /// <summary>
    /// Static class to apply algorithms used to calculate check digits.
    /// </summary>
    public static class CheckDigitAlgorithms
    {
        /// <summary>
        /// Joins the list into a decimal string and compares its value mod 7: [1, 2, 3] gives 123 %
        /// 7 = 4. An empty list, or too many digits for a long, makes long.Parse throw.
        /// </summary>
        public static bool Mod7(List<int> list, int checkDigit)
        {
            StringBuilder stringBuilder = new StringBuilder();
            foreach (int num in list)
            {
                stringBuilder.Append(num);
            }
            return (long.Parse(stringBuilder.ToString()) % 7) == checkDigit;
        }
        /// <summary>
        /// Weights zero-based even positions by evensMultiplier and odd ones by oddsMultiplier,
        /// then takes the gap up to the next multiple of 10: [1, 2, 3] with multipliers 3 and 1
        /// sums to 14, giving check digit 6.
        /// </summary>
        public static bool Mod10(List<int> list, int checkDigit, int evensMultiplier, int oddsMultiplier)
        {
            int sum = 0;
            int count = 0;

            foreach (int number in list)
            {
                sum += (count % 2 == 0) ? evensMultiplier * number : oddsMultiplier * number;
                count++;
            }

            sum = sum % 10;
            if (sum != 0)
            {
                sum = 10 - sum;
            }
            return sum == checkDigit;
        }

        /// <summary>
        /// S10 is basically a left to right weighted summation. The weights this time are 8, 6, 4, 2, 3, 5, 9, 7.
        /// </summary>
        public static bool S10(List<int> list, int checkDigit)
        {
            int[] weights = { 8, 6, 4, 2, 3, 5, 9, 7 };
            int sum = 0;
            int index = 0;
            if (list.Count > weights.Length)
            {
                return false;
            }
            foreach (var number in list)
            {
                sum += number * weights[index];
                ++index;
            }

            // A remainder of 1 maps to 0, 0 maps to 5, and any other r maps to 11 - r; [1] sums to
            // 8, and 8 % 11 = 8 gives check digit 3. More than eight digits have already failed
            // above.
            int result = sum % 11;
            if (result == 1)
            {
                result = 0;
            }
            else if (result == 0)
            {
                result = 5;
            }
            else
            {
                result = 11 - result;
            }
            return (result == checkDigit);
        }

        public static bool SumProductWithWeightingsAndModulo(List<int> list, int checkDigit, int[] weightings, int modulo1, int modulo2)
        {
            int sum = 0;
            int index = 0;
            if (list.Count > weightings.Length)
            {
                return false;
            }
            foreach (var number in list)
            {
                sum += number * weightings[index];
                index++;
            }
            // Weightings [3, 1] with moduli 11 and 10 turn [4, 5] into 17 % 11 % 10 = 6; a zero
            // modulus throws DivideByZeroException.
            return (sum % modulo1 % modulo2) == checkDigit;
}

    }
}
