// Stands in for the ADO Stream (ADODB.Stream): text or bytes in memory, text kept in its Charset
// ("Unicode" by default, with its byte-order mark), positions counted in bytes.
using System;
using System.IO;
using System.Runtime.InteropServices;
using System.Text;

namespace ADODB
{
    [ProgId("ADODB.Stream")]
    public class Stream
    {
        private MemoryStream mData;

        public StreamTypeEnum Type { get; set; } = StreamTypeEnum.adTypeText;
        public string Charset { get; set; } = "Unicode";
        public ConnectModeEnum Mode { get; set; }
        public int LineSeparator { get; set; } = -1;
        public int State => mData != null ? (int)ObjectStateEnum.adStateOpen : (int)ObjectStateEnum.adStateClosed;

        private Encoding Enc => Charset.Equals("Unicode", StringComparison.OrdinalIgnoreCase) ? Encoding.Unicode : Encoding.GetEncoding(Charset);
        private MemoryStream Data => mData ?? throw Connection.Raise(new Error(3704, "Operation is not allowed when the object is closed."));

        public void Open(object Source = null, ConnectModeEnum Mode = ConnectModeEnum.adModeUnknown, int Options = -1, string UserName = "", string Password = "")
        {
            mData = new MemoryStream();
            this.Mode = Mode;
        }

        public void Close() { Data.Dispose(); mData = null; }

        public int Position { get => (int)Data.Position; set => Data.Position = value; }
        public int Size => (int)Data.Length;
        public bool EOS => Data.Position >= Data.Length;
        public void SetEOS() => Data.SetLength(Data.Position);
        public void Flush() { }

        public void WriteText(string Data, StreamWriteEnum Options = StreamWriteEnum.adWriteChar)
        {
            var enc = Enc;
            if (this.Data.Position == 0 && this.Data.Length == 0) { var bom = enc.GetPreamble(); this.Data.Write(bom, 0, bom.Length); }
            string text = Options == StreamWriteEnum.adWriteLine ? Data + "\r\n" : Data;
            var bytes = enc.GetBytes(text ?? "");
            this.Data.Write(bytes, 0, bytes.Length);
        }

        public string ReadText(int NumChars = -1)
        {
            var enc = Enc;
            var bom = enc.GetPreamble();
            if (Data.Position == 0 && Data.Length >= bom.Length && bom.Length > 0) Data.Position = bom.Length;
            var rest = new byte[Data.Length - Data.Position];
            Data.Read(rest, 0, rest.Length);
            string text = enc.GetString(rest);
            if (NumChars >= 0 && NumChars < text.Length)
            {
                Data.Position -= enc.GetByteCount(text.Substring(NumChars));
                text = text.Substring(0, NumChars);
            }
            return text;
        }

        public void Write(object Buffer) { var b = (byte[])Buffer; Data.Write(b, 0, b.Length); }

        public object Read(int NumBytes = -1)
        {
            int n = NumBytes < 0 ? (int)(Data.Length - Data.Position) : (int)Math.Min(NumBytes, Data.Length - Data.Position);
            var b = new byte[n];
            Data.Read(b, 0, n);
            return b;
        }

        public void SaveToFile(string FileName, SaveOptionsEnum Options = SaveOptionsEnum.adSaveCreateNotExist)
        {
            if (Options == SaveOptionsEnum.adSaveCreateNotExist && File.Exists(FileName)) throw Connection.Raise(new Error(3004, "Write to file failed."));
            File.WriteAllBytes(FileName, Data.ToArray());
        }

        public void LoadFromFile(string FileName)
        {
            mData = new MemoryStream();
            var b = File.ReadAllBytes(FileName);
            mData.Write(b, 0, b.Length);
            mData.Position = 0;
        }
    }
}
