/*
 * Reads a resource file into a two-dimensional string array through the CSV reader, rethrowing any
 * failure with the file name.
 */
using Evdavia.NET.IO;
using System;
using System.Linq;

namespace Evdavia.NET.Globalization
{
    public class Resources
    {
        public Resources() { }
        
        public String[,] Strings(string FileName) 
        {
            try { return new IO.CSV().ToArray(FileName); } 
            catch(Exception ex)
            {
                // The message embeds the caught exception's full ToString text, stack trace
                // included.
                throw new Exception(String.Format("Load of resource file [{0}] failed. The error was {1}", FileName, ex.ToString()));
            }

        }

    }
}
