/*
 * Builds and parses length-prefixed frames sent over named pipes: a 4-byte body length, a 4-byte
 * type code, then the UTF-8 body. MakeRequestMessage and MakeResponseMessage return a whole frame
 * as one array, so the caller can send it with a single Write. GetRequest reads a frame from the
 * server stream and GetResponse reads one from the client stream. Both use ReadHeaderInt for the
 * two header integers and ReadMessageBody for the body, so the header is fully consumed before the
 * body read starts. Integers go through BitConverter, so both ends must share the machine's byte
 * order.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.IO.Pipes;
using System.Linq;
using System.Text;

// RDAddInIPCProtocol
// This class provides a standard IPC message contract for bidirectional communication
// between the Reports Designer Excel add-in and the X3 add-in.

namespace FenlaVan
{
    public class Protocol
    {
        /// <summary>
        /// The length field counts UTF-8 bytes, not characters. A one-space text gives a 9-byte
        /// frame: length 1, the type code, then one body byte. A null text throws at ToCharArray.
        /// </summary>
        public static byte[] MakeRequestMessage(Request.RequestTypes requestType, string messageText)
        {
            List<byte> messageBody = new UTF8Encoding().GetBytes(messageText.ToCharArray()).ToList();
            List<byte> messageLength = BitConverter.GetBytes(messageBody.Count).ToList();
            List<byte> request = BitConverter.GetBytes((int)requestType).ToList();
            List<byte> message = new List<byte>();

            // Readers take the length first and then the type, so swapping these two AddRange
            // calls would make GetRequest and GetResponse misread both values.
            message.AddRange(messageLength);
            message.AddRange(request);
            message.AddRange(messageBody);

            return message.ToArray();
        }

        /// <summary>
        /// Same layout as MakeRequestMessage, with a response code in the second slot. An empty
        /// text gives an 8-byte frame with length 0.
        /// </summary>
        public static byte[] MakeResponseMessage(Response.ResponseTypes responseType, string messageText)
        {
            List<byte> messageBody = new UTF8Encoding().GetBytes(messageText.ToCharArray()).ToList();
            List<byte> messageLength = BitConverter.GetBytes(messageBody.Count).ToList();
            List<byte> response = BitConverter.GetBytes((int)responseType).ToList();
            List<byte> message = new List<byte>();

            message.AddRange(messageLength);
            message.AddRange(response);
            message.AddRange(messageBody);

            return message.ToArray();
        }

        /// <summary>
        /// Reads one request frame. The two header reads each loop until all 4 bytes arrive.
        /// </summary>
        public static Request GetRequest(NamedPipeServerStream fromPipeServer)
        {
            byte[] byteIntBuffer = new byte[5]; //5 bytes in case we ever need UTF-32.
            byte[] byteRequestBuffer = new byte[5];
            int messageLength = 0;
            byte[] byteBuffer = null;
            char[] charBuffer = null;
            int charCount = 0;
            Decoder decoder = Encoding.UTF8.GetDecoder();

            ReadHeaderInt(fromPipeServer, byteIntBuffer);
            messageLength = BitConverter.ToInt32(byteIntBuffer, 0);
            ReadHeaderInt(fromPipeServer, byteRequestBuffer);

            // The integer is cast without a range check, so an unknown code becomes an enum value
            // with no named member.
            Request.RequestTypes requestType = (Request.RequestTypes)BitConverter.ToInt32(byteRequestBuffer, 0);

            byteBuffer = ReadMessageBody(fromPipeServer, messageLength);
            // Sizing the array with GetCharCount first lets GetChars decode the whole body in one
            // call. A body cut short by ReadMessageBody decodes only the bytes that arrived.
            charBuffer = new char[decoder.GetCharCount(byteBuffer, 0, byteBuffer.Length)];
            charCount = decoder.GetChars(byteBuffer, 0, byteBuffer.Length, charBuffer, 0);

            string msg = new string(charBuffer, 0, charCount);

            return new Request(requestType, msg);
        }

        public static Response GetResponse(NamedPipeClientStream pipeClient)
        {
            var byteIntBuffer = new byte[5]; //5 bytes in case we ever need UTF-32.
            var byteMessageBuffer = new byte[5];
            var messageLength = 0;
            byte[] byteBuffer = null;
            char[] charBuffer = null;
            int charCount = 0;
            Decoder decoder = Encoding.UTF8.GetDecoder();

            ReadHeaderInt(pipeClient, byteIntBuffer);
            messageLength = BitConverter.ToInt32(byteIntBuffer, 0);
            ReadHeaderInt(pipeClient, byteMessageBuffer);

            Response.ResponseTypes responseType = (Response.ResponseTypes)BitConverter.ToInt32(byteMessageBuffer, 0);

            byteBuffer = ReadMessageBody(pipeClient, messageLength);
            charBuffer = new char[decoder.GetCharCount(byteBuffer, 0, byteBuffer.Length)];
            charCount = decoder.GetChars(byteBuffer, 0, byteBuffer.Length, charBuffer, 0);

            var msg = new string(charBuffer, 0, charCount);

            return new Response(responseType, msg);
        }

        /// <summary>
        /// Reads messageLength bytes unless the pipe returns 0 first; in that case the shorter body
        /// is returned instead of an exception. Reads go in chunks of at most 4096 bytes, so 10000
        /// bytes arrive as 4096, 4096 and 1808. A length of 0 makes a zero-size chunk and returns
        /// an empty array without reading.
        /// </summary>
        private static byte[] ReadMessageBody(PipeStream pipe, int messageLength)
        {
            if (messageLength < 0)
                throw new InvalidDataException("Message length is negative.");

            var body = new MemoryStream();
            var chunk = new byte[Math.Min(messageLength, 4096)];
            while (body.Length < messageLength)
            {
                int read = pipe.Read(chunk, 0, (int)Math.Min(chunk.Length, messageLength - body.Length));
                if (read <= 0)
                    break;
                body.Write(chunk, 0, read);
            }
            return body.ToArray();
        }

        /// <summary>
        /// Fills only buffer[0..3], so the fifth byte of the callers' buffers is never written.
        /// Unlike the body read, a pipe that closes here throws EndOfStreamException.
        /// </summary>
        private static void ReadHeaderInt(PipeStream pipe, byte[] buffer)
        {
            int offset = 0;
            while (offset < 4)
            {
                int read = pipe.Read(buffer, offset, 4 - offset);
                if (read <= 0)
                    throw new EndOfStreamException("Pipe closed before the message header was read.");
                offset += read;
            }
        }
    }
}
