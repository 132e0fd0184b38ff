using System;
using System.Collections.Generic;
using System.Linq;

namespace Evdavia.NET.ReportingTrees
{
    /// This class defines some supporting functions used by the reporting tree DLL.
    public abstract class SupportingFunctions
    {
        /// <summary>
        /// Value must be an absolute path or the Uri constructor throws; backslashes and this
        /// machine's separator are allowed as folder separators.
        /// </summary>
        public static bool ContainsIllegalFileNameChars(string Value)
        {
            char c = '\0';

            Uri NetworkPathCheck;
            NetworkPathCheck = new Uri(Value);
            if (!NetworkPathCheck.IsUnc)
            {
                foreach (char cc in System.IO.Path.GetInvalidFileNameChars())
                {
                    c = cc;
                    if (c == System.IO.Path.DirectorySeparatorChar)
                        continue;
                    switch (c)
                    {
                        case '\\':
                            continue;
                        case ':':
                            break;
                        default:
                            if (Value.Contains(c))
                            {
                                return true;
                            }//if
                            break;
                    }

                    // The colon is allowed only in the drive part, so it is searched for after the
                    // first two characters.
                    if (c == ':')
                    {
                        if (Value.Remove(0, 2).Contains(c))
                        {
                            return true;
                        }
                    }//if
                }

                // A local path must start with a drive letter and a colon, such as "C:", or, where
                // the volume separator is '/', with it.
                if (!(Char.IsLetter(Value[0]) && (Value[1] == ':')) && Value[0] != System.IO.Path.VolumeSeparatorChar)
                {
                    // Some generic folder in the C: drive was Not specified. 
                    //For C: drive, there has to be a colon in the 2nd position of the path.
                    return true;
                } //if

            }//if
            else
            {
                // For UNC paths any invalid file-name character except the backslash is refused,
                // the colon included.
                foreach (char cc in System.IO.Path.GetInvalidFileNameChars())
                {
                    c = cc;
                    if (c != '\\')
                    {
                        if (Value.Contains(c))
                        {
                            return true;
                        }//if

                    }//if
                }//foreach

            }//else


            return false;

        }

        /// <summary>
        /// Checks a bare file name: any backslash or other invalid file-name character is refused.
        /// </summary>
        public static bool ContainsIllegalFileNameChars2(string Value)
        {
            char c = '\0';
            if (Value.Contains("\\"))
            {
                return true;
            }
            else
            {
                foreach (char cc in System.IO.Path.GetInvalidFileNameChars())
                {
                    c = cc;
                    if (c != '\\')
                    {
                        if (Value.Contains(c))
                        {
                            return true;
                        }//if
                    }//if

                }//foreach
            }//else

            return false;

        }
    }

}
