using System;
using System.Collections.Generic;
using System.Linq;

namespace ValmeVex.ExcelFunctions.RDAtoRDBridge
{
    /// <summary>
    /// Request type and payload for the RD-side server. Its enum values travel as plain integers,
    /// so both ends must number them the same way.
    /// </summary>
    public class RDAToRDRequest
    {
        /// <summary>
        /// Holds the definitions of the types of messages that the various functions in this class can accept.
        /// </summary>
        public enum RequestTypes
        {
            /// <summary>
            /// These values are wire codes and overlap Request.RequestTypes 1 to 5.
            /// </summary>
            ReloadRDAAddIn = 1,
            ReloadRDAAddIn_GetMultiVerConfigNameToActivate = 2,
            OpenManageLayouts = 3,
            GetListOfLayouts = 4,
            GenerateThisLayout = 5
        }

        /// <summary>
        /// This must be identical to the delimiter in Request and in the clients, or joined
        /// parameters will not split back correctly.
        /// </summary>
        private const string PARAM_DELIMITER = "^%&PARAMDELIM&%^";

        /// <summary>
        /// The constructor of the RDAToRDRequest class.
        /// </summary>
        /// <param name="requestType">The type of request being made.</param>
        /// <param name="data">The data to include with this request.</param>
        public RDAToRDRequest(RequestTypes requestType, string data)
        {
            this.Data = data;
            this.RequestType = requestType;
        }

        /// <summary>
        /// Static method to take a collection of params and turn them into a single string with the appropriate delimiters inserted between them.
        /// </summary>
        /// <param name="parameters">The parameter values to combine.</param>
        /// <returns>A string containing all params delimited in the string.</returns>
        public static string MakeParamsString(params string[] parameters)
        {
            // The delimiter goes before every parameter except the first. For example, ("a", "b") gives
            // "a" + PARAM_DELIMITER + "b".
            string retVal = "";
            bool isFirst = true;

            foreach (string param in parameters)
            {
                if (!isFirst)
                {
                    retVal += PARAM_DELIMITER;
                }
                isFirst = false;
                retVal += param;
            }

            return retVal;
        }

        /// <summary>
        /// Static method to take a sinlge string an break it up into multiple ones based on the delimiters inserted in them.
        /// </summary>
        /// <param name="parameterString">The delimited string to extract parameters from.</param>
        /// <returns>A list holding all of the params found in this string.</returns>
        public static string[] GetParamsFromString(string parameterString)
        {
            List<string> retVal = new List<string>();

            // A null or empty input yields an empty array, not one empty element.
            if (!string.IsNullOrEmpty(parameterString))
            {
                // StringSplitOptions.None keeps empty fields, so "a" + PARAM_DELIMITER gives ["a",
                // ""] and parameter positions are preserved.
                string[] dataElements = parameterString.Split(new string[] { PARAM_DELIMITER }, StringSplitOptions.None);

                foreach (string dataElement in dataElements)
                {
                    // We want to add an empty string for cases where the parameter may actually be an empty string as opposed to not being there at all.
                    if (!string.IsNullOrEmpty(dataElement))
                    {
                        retVal.Add(dataElement);
                    }
                    else
                    {
                        retVal.Add("");
                    }
                }
            }

            return retVal.ToArray();
        }

        /// <summary>
        /// The data to send along with the request.
        /// </summary>
        public string Data
        {
            get;
            private set;
        }

        /// <summary>
        /// The type of request being made.
        /// </summary>
        public RequestTypes RequestType
        {
            get;
            private set;
        }
    }
}
