namespace ValmeVex.ExcelFunctions.RDAtoRDBridge
{
    /// <summary>
    /// Reply to a single request. The type code and the text travel in the same frame layout as
    /// requests.
    /// </summary>
    public class Response
    {
        /// <summary>
        /// Holds the definitions of the types of response messages that the various functions in this class can return.
        /// </summary>
        public enum ResponseTypes
        {
            /// <summary>
            /// The clients compare only against FAIL, so any value other than 2, including 0,
            /// counts as success.
            /// </summary>
            SUCCESS = 1,
            FAIL = 2,
            SuccessReply = SUCCESS,
            Error = FAIL
        }

        /// <summary>
        /// The constructor of the Response class.
        /// </summary>
        /// <param name="responseType">The type of response being made.</param>
        /// <param name="data">The data to include with this response.</param>
        public Response(ResponseTypes responseType, string data)
        {
            this.Data = data;
            this.ResponseType = responseType;
        }

        /// <summary>
        /// The data to send along with the response.
        /// </summary>
        public string Data
        {
            get;
            private set;
        }

        /// <summary>
        /// The type of response being returned.
        /// </summary>
        public ResponseTypes ResponseType
        {
            get;
            private set;
        }
    }
}
