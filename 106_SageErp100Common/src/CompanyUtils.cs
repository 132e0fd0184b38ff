using System;
using System.Text;

namespace Sage.Erp100.Common
{
    /// <summary>
    /// Useful company related definitions.
    /// </summary>
    public static class CompanyUtils
    {
        /// <summary>
        /// Get the company code from the company text.
        /// </summary>
        /// <param name="company">
        /// The company string to parse.
        /// </param>
        /// <returns>
        /// The company code, usually three characters, like AAA.
        /// </returns>
        public static string CompanyCode(string company)
        {
            // Null and empty come back unchanged rather than as an empty code.
            if (string.IsNullOrEmpty(company)) return company;

            var index = company.LastIndexOf('(');

            // Text without any '(' is returned whole, since it is taken to be a code already.
            if (index < 0) return company;

            var builder = new StringBuilder();

            // Takes at most three characters after the last '(' and stops early at ')', a space or
            // '-'. For example "Demo (ABC-1)" gives "ABC" and "X (AB)" gives "AB".
            for (var i = (index + 1); i < company.Length; i++)
            {
                if ((company[i] == ')') || (company[i] == ' ') || (company[i] == '-')) break;
                builder.Append(company[i]);
                if (builder.Length == 3) break;
            }

            return builder.ToString();
        }
    }
}
