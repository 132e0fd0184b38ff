/*
 * Reports a parser error together with the token it concerns and the name of the method that
 * raised it. Message is overridden, so each read rebuilds the text from the calling method name, a
 * blank line and the base message.
 */
using Sage.Lambda.Internal;
using System;
using System.Text;

namespace Sage.Lambda.Exceptions
{
    public class ParserException : Exception
    {
        //
        // Members
        //
        private readonly Token _token;
        private readonly string _caller;

        /// <summary>
        /// For example, caller "ParseUnary" with message "Bad token" gives the caller line, a blank
        /// line, then "Bad token".
        /// </summary>
        private string GenerateMessage()
        {
            StringBuilder message = new StringBuilder();

            message.Append("Parser exception occured in method '" + _caller + "'.\r\n\r\n" + base.Message);

            return message.ToString();
        }

        //
        // Construction
        //
        public ParserException(string message, Token token, string caller) : base(message)
        {
            _token = token;
            _caller = caller;
        }

        //
        // Properties
        //
        public string CallingMethod
        {
            get { return _caller; }
        }

        public override string Message
        {
            get
            {
                // This does not recurse, because GenerateMessage reads base.Message, which is the
                // constructor's text.
                return GenerateMessage();
            }
        }

        public Token Token
        {
            get { return _token; }
        }

    }
}
