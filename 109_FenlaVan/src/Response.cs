/*
 * Carries a decoded reply code and text. SUCCESS is 1, FAIL is 2, and ExitedOK is another name for
 * 1.
 */
namespace FenlaVan
{
    public class Response
    {
        public enum ResponseTypes
        {
            SUCCESS = 1, FAIL,
            ExitedOK = SUCCESS
        }

        public Response(ResponseTypes responseType, string data)
        {
            Data = data;
            ResponseType = responseType;
        }

        public string Data { get; private set; }
        public ResponseTypes ResponseType { get; private set; }
    }
}
