using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.IO;
using System.IO.Pipes;

namespace ValmeVex.ExcelFunctions.RDAtoRDBridge
{
    /// <summary>
    /// Builds and reads the wire frame shared by both pipe pairs: a 4-byte body length, a 4-byte
    /// type code, then the UTF-8 body. Both ends must agree on this layout and on the machine byte
    /// order BitConverter uses.
    /// </summary>
    internal class Protocol
    {
        internal static byte[] MakeRequestMessage(Request.RequestTypes requestType, string messageText)
        {
            // The enum is sent as its integer value, so renumbering a member changes what the
            // other side receives.
            return MakeRequestMessage((int)requestType, messageText);
        }

        internal static byte[] MakeRequestMessage(RDAToRDRequest.RequestTypes requestType, string messageText)
        {
            // RDAToRDRequest codes 1 to 5 are the same integers as the first five Request codes.
            // Only the pipe a frame travels on tells which enum it belongs to.
            return MakeRequestMessage((int)requestType, messageText);
        }

        /// <summary>
        /// For example, type 3 with text "AB" gives, on a little-endian machine, 02 00 00 00 | 03
        /// 00 00 00 | 41 42, which is 10 bytes.
        /// </summary>
        private static byte[] MakeRequestMessage(int requestType, string messageText)
        {
            // This method takes a reequest type and a request message and turns them into a collection of bytes that
            // can be sent (using IPC) to the server process.  The result is a byte array, the (length of the message text
            // converted to 4 bytes concatenated with 
            // the request type converted to 4 bytes concatenated with 
            // the message text (which is in UTF8 format when written to the stream.

            UTF8Encoding encoding = new UTF8Encoding();
            // A null or empty text leaves this list empty, so the frame is just the 8 header bytes
            // with a length of 0.
            List<byte> messageBytes = new List<byte>();

            // Note that the RequestMessage can be null or an empty string.  Hence the test below.
            if (!string.IsNullOrEmpty(messageText))
            {
                messageBytes = encoding.GetBytes(messageText.ToCharArray()).ToList();
            }

            // The length counts encoded bytes, not characters. "é" is one char but two UTF-8
            // bytes, so it is sent as a length of 2.
            List<byte> byteCount = BitConverter.GetBytes(messageBytes.Count).ToList();
            List<byte> requestTypeBytes = BitConverter.GetBytes(requestType).ToList();

            List<byte> messageToPipe = new List<byte>();

            messageToPipe.AddRange(byteCount);
            messageToPipe.AddRange(requestTypeBytes);
            messageToPipe.AddRange(messageBytes);

            return messageToPipe.ToArray();
        }

        /// <summary>
        /// Unlike the request builder, this has no null check, so messageText must not be null. An
        /// empty string gives an 8-byte frame with a length of 0.
        /// </summary>
        internal static byte[] MakeResponseMessage(Response.ResponseTypes responseType, string messageText)
        {
            // This method takes a response type and a response message and turns them into a collection of bytes that
            // can be sent (using IPC) to the client process.  The result is a byte array, the (length of the message text
            // converted to 4 bytes concatenated with 
            // the response type converted to 4 bytes concatenated with 
            // the message text (which is in UTF8 format when written to the stream.

            UTF8Encoding encoding = new UTF8Encoding();

            List<byte> messageBytes = encoding.GetBytes(messageText.ToCharArray()).ToList();
            // The same length-then-type order as requests, so GetResponse can read it with the
            // same steps.
            List<byte> byteCount = BitConverter.GetBytes(messageBytes.Count).ToList();
            // Only FAIL is tested by the clients. Any other type code reaching them is treated as
            // success.
            List<byte> responseTypeBytes = BitConverter.GetBytes((int)responseType).ToList();

            List<byte> messageToPipe = new List<byte>();

            messageToPipe.AddRange(byteCount);
            messageToPipe.AddRange(responseTypeBytes);
            messageToPipe.AddRange(messageBytes);

            return messageToPipe.ToArray();
        }

        /// <summary>
        /// Every frame read here is decoded as a Request.RequestTypes, whatever enum the sender
        /// used. The integer is cast without a range check.
        /// </summary>
        internal static Request GetRequest(NamedPipeServerStream fromPipeServer)
        {
            // The reverse of the Make* methods.  Takes the number bytes sent, converts the result to an integer and 
            // then sets the appropriate number of bytes in a UTF8 character array.  Then returns the data as a 
            // Request object (which includes the reqest type and the request message.

            byte[] byteCountBytes = new byte[5];
            byte[] reqestTypeBytes = new byte[5];
            int byteCount = 0;
            byte[] messageBytes = null;
            char[] messageText = null;
            int charCount = 0;

            Decoder decoder = Encoding.UTF8.GetDecoder();

            // BitConverter reads only the first 4 bytes of the 5-byte buffer.
            ReadHeaderField(fromPipeServer, byteCountBytes);
            byteCount = BitConverter.ToInt32(byteCountBytes, 0);

            ReadHeaderField(fromPipeServer, reqestTypeBytes);
            int requestTypeValue = BitConverter.ToInt32(reqestTypeBytes, 0);

            messageBytes = ReadMessageBytes(fromPipeServer, byteCount);
            string messageString = "";

            // A length of 0 skips decoding and yields an empty string, never null.
            if (byteCount > 0)
            {
                // UTF-8 never yields more chars than bytes, so Length + 1 always has room for the
                // decoded text.
                messageText = new char[messageBytes.Length + 1];
                charCount = decoder.GetChars(messageBytes, 0, messageBytes.Length, messageText, 0);

                messageString = new string(messageText, 0, charCount);
            }
            return new Request((Request.RequestTypes)requestTypeValue, messageString);
        }

        /// <summary>
        /// Unlike GetRequest, this sizes the char buffer from GetCharCount, and it always decodes,
        /// even an empty body.
        /// </summary>
        internal static Response GetResponse(NamedPipeClientStream pipeClient)
        {
            // The reverse of the Make* methods.  Takes the number bytes sent, converts the result to an integer and 
            // then sets the appropriate number of bytes in a UTF8 character array.  Then returns the data as a 
            // Response object (which includes the response type and the response message.

            byte[] byteCountBytes = new byte[5];
            byte[] resposeTypeBytes = new byte[5];

            int byteCount = 0;
            int responseTypeAsInt = 0;

            byte[] messageBytes = null;
            int charCount = 0;

            Decoder decoder = Encoding.UTF8.GetDecoder();

            ReadHeaderField(pipeClient, byteCountBytes);
            byteCount = BitConverter.ToInt32(byteCountBytes, 0);

            ReadHeaderField(pipeClient, resposeTypeBytes);
            responseTypeAsInt = BitConverter.ToInt32(resposeTypeBytes, 0);

            // The body may come back shorter than byteCount when the pipe ends or the message
            // completes early. The decoded text is then only what arrived.
            messageBytes = ReadMessageBytes(pipeClient, byteCount);

            char[] messageText = new char[decoder.GetCharCount(messageBytes, 0, messageBytes.Length)];

            charCount = decoder.GetChars(messageBytes, 0, messageBytes.Length, messageText, 0);

            string messageString = new string(messageText, 0, charCount);

            return new Response((Response.ResponseTypes)responseTypeAsInt, messageString);
        }

        private static void ReadHeaderField(PipeStream pipe, byte[] buffer)
        {
            // Reads exactly 4 header bytes, looping over short reads.
            int total = 0;
            while (total < 4)
            {
                int read = pipe.Read(buffer, total, 4 - total);
                if (read <= 0)
                {
                    throw new EndOfStreamException("The pipe closed before a full message header was read.");
                }
                total += read;
            }
        }

        /// <summary>
        /// The returned array holds only the bytes actually received, which may be fewer than
        /// byteCount.
        /// </summary>
        private static byte[] ReadMessageBytes(PipeStream pipe, int byteCount)
        {
            // Reads up to byteCount bytes in chunks, so that the buffer only grows with the data that actually arrives.
            if (byteCount < 0)
            {
                // A negative length would make the chunk size and the loop bound meaningless, so
                // the read is refused outright.
                throw new InvalidDataException("The message length read from the pipe is negative.");
            }

            MemoryStream received = new MemoryStream();
            // Capping the chunk at 4096 bytes keeps a large declared length from allocating up
            // front. A length of 0 gives an empty chunk, and the loop never runs.
            byte[] chunk = new byte[Math.Min(byteCount, 4096)];

            while (received.Length < byteCount)
            {
                // Never asks for more than the bytes still owed, so the next frame's bytes are not
                // consumed.
                int read = pipe.Read(chunk, 0, (int)Math.Min(chunk.Length, byteCount - received.Length));
                if (read <= 0)
                {
                    // A read of 0 means the other end closed the pipe, so the loop stops with what
                    // it has.
                    break;
                }
                received.Write(chunk, 0, read);

                // In message mode, the end of the pipe message is taken as the end of the body,
                // even if the declared length is not yet reached.
                if (pipe.ReadMode == PipeTransmissionMode.Message && pipe.IsMessageComplete)
                {
                    break;
                }
            }

            return received.ToArray();
        }
    }
}
