using System;
using System.Collections.Generic;
using System.Linq;

namespace ValmeVex.ExcelFunctions.RDAtoRDBridge
{
    /// <summary>
    /// Request type and payload for the RDA-side server. Protocol.GetRequest always decodes
    /// incoming frames into this type.
    /// </summary>
    public class Request
    {
        /// <summary>
        /// Holds the definitions of the types of messages that the various functions in this class can accept.
        /// </summary>
        public enum RequestTypes
        {
            /// <summary>
            /// These values are wire codes read back by a direct cast. Renumbering them breaks any
            /// peer built against the old numbers.
            /// </summary>
            ExecuteXMLQuery = 1,
            ShowTaskPane = 2,
            GetConfigFileText = 3,
            GetAccountsForLink = 4,
            GetMaxSizeInBytesForAllAccountsLink = 5,
            StartRDAddInDataLoad = 6,
            TurnOnAutoDataLoad = 7,
            TurnOffAutoDataLoad = 8,
            GetAccountsForAttribute = 9,
            UpdateLayoutsList = 10,
            AddNewAccounts = 11,
            // What the report designer's pipe server reads from RDIPCClient's RDAToRDRequest frames
            ReloadRDAddIn = (int)RDAToRDRequest.RequestTypes.ReloadRDAAddIn,
            GetRDAddInObjectFormsOnWorkbook = (int)RDAToRDRequest.RequestTypes.ReloadRDAAddIn_GetMultiVerConfigNameToActivate,
            LaunchWizard = (int)RDAToRDRequest.RequestTypes.OpenManageLayouts,
            GetListOfLayout = (int)RDAToRDRequest.RequestTypes.GetListOfLayouts,
            GenerateReportLayout = (int)RDAToRDRequest.RequestTypes.GenerateThisLayout
        }

        /// <summary>
        /// This must be identical to the delimiter in RDAToRDRequest and in the clients, or joined
        /// parameters will not split back correctly.
        /// </summary>
        private const string PARAM_DELIMITER = "^%&PARAMDELIM&%^";

        /// <summary>
        /// The constructor of the Request class.
        /// </summary>
        /// <param name="requestType">The type of request being made.</param>
        /// <param name="data">The data to include with this request.</param>
        public Request(RequestTypes requestType, string data)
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
            // The delimiter goes in before every parameter but the first. For example, ("a", "b") gives
            // "a" + PARAM_DELIMITER + "b".
            string retVal = "";
            bool isFirstParam = true;

            foreach (string param in parameters)
            {
                if (!isFirstParam)
                {
                    retVal += PARAM_DELIMITER;
                }
                isFirstParam = false;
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
