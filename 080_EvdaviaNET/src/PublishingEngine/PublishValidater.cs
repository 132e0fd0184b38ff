/*
 * Checks the distribution setup of a workbook before publishing and gathers every problem it finds
 * into one multi-line message. The workbook arrives as an untyped object and is read only through
 * late-bound reflection calls (Names, Worksheets, Name, Value), with collections indexed from 1.
 * GetValidateDistributionInstructions drives the work. It finds the directive folder from the
 * ENG_BI_REPOS_PATH named range and loads each directive linked to a worksheet. It removes links
 * whose worksheet is gone and saves that change, then checks each directive's folder, FTP host and
 * email recipients. The static helpers convert between a directive name and its .rul file name,
 * and the other methods serve the main check.
 */
using System;
using System.Linq;
using System.Text.RegularExpressions;
using System.IO;
using Evdavia.NET.Publishing;
using System.Collections.Generic;
using System.Windows.Forms;
using Evdavia.NET.ExcelStringParser;
using Evdavia.NET.Converter;
using System.Net.NetworkInformation;
using System.Reflection;

namespace Evdavia.NET.PublishingEngine
{

    /// <summary>
    /// Has no fields besides one constant, so an instance carries no state from one call to the
    /// next.
    /// </summary>
    public class PublishValidater
    {

        /// <summary>
        /// Extension of a distribution directive file; both name conversions below add or strip
        /// exactly this text, and the match is case-sensitive.
        /// </summary>
        private const string DISTRIBUTIONDIRECTIVE_FILE_EXTENSION = ".rul";

        /// <summary>
        /// Adds the extension unless the name already ends with it, so "Weekly" becomes
        /// "Weekly.rul" while "Weekly.rul" is returned unchanged; null or empty input comes back as
        /// is.
        /// </summary>
        public static string GetDirectiveFileNameFromName(string directiveName)
        {
            if (string.IsNullOrEmpty(directiveName))
                return directiveName;

            if (!directiveName.EndsWith(DISTRIBUTIONDIRECTIVE_FILE_EXTENSION))
                return directiveName + DISTRIBUTIONDIRECTIVE_FILE_EXTENSION;

            return directiveName;
        }
        /// <summary>
        /// Removes every occurrence of ".rul", then keeps only the text after the last backslash,
        /// so C:\Repo\Distribution\Weekly.rul yields "Weekly". Null or empty input is returned
        /// unchanged.
        /// </summary>
        public static string GetDirectiveNameFromFileName(string directiveFileName)
        {
            if (string.IsNullOrEmpty(directiveFileName))
                return directiveFileName;

            string thisDirectiveName = directiveFileName.Replace(DISTRIBUTIONDIRECTIVE_FILE_EXTENSION, "");

            if (thisDirectiveName.IndexOf("\\") >= 0)
                thisDirectiveName = thisDirectiveName.Substring(thisDirectiveName.LastIndexOf("\\") + 1);

            return thisDirectiveName;
        }

        /// <summary>
        /// Ensures a trailing backslash so a folder name can be appended directly: C:\Repo becomes
        /// C:\Repo\ and a path already ending in a backslash is left alone.
        /// </summary>
        private string WrapPath(string Path)
        {
            if (string.IsNullOrEmpty(Path))
                return Path;
            else
            {
                return Path + (Microsoft.VisualBasic.Strings.Right(Path, 1) == "\\" ? "" : "\\");
            }
        }

        /// <summary>
        /// Removes the first "=", then drops the first remaining character and the last one. For
        /// ="C:\Repo" the steps give "C:\Repo", then C:\Repo", then C:\Repo, so the text after the
        /// equals sign must be wrapped in one character on each side.
        /// </summary>
        private string NamedRangeToString(string NameRange)
        {
            string returnString = Microsoft.VisualBasic.Strings.Mid(Microsoft.VisualBasic.Strings.Replace(NameRange, "=", "", 1, 1, Microsoft.VisualBasic.CompareMethod.Text), 2);
            return Microsoft.VisualBasic.Strings.Left(returnString, Microsoft.VisualBasic.Strings.Len(returnString) - 1);
        }

        /// <summary>
        /// Reads the repository root from the ENG_BI_REPOS_PATH named range and returns it with a
        /// trailing backslash. A missing range throws with a localised message; a value that
        /// reduces to an empty string yields an empty root, and paths built on it are then
        /// relative.
        /// </summary>
        private string GetMetaDataPath(object workbook)
        {
            string rootPath = "";

            // GetWorkbookNamedRangeByName upper-cases only the workbook's names, so the argument
            // must already be in capitals, as it is here.
            if (DoesWorkBookNamedRangeExist(workbook, "ENG_BI_REPOS_PATH"))
            {
                //Get the Named Range that has the Root Path in it.
                object namedRange = GetWorkbookNamedRangeByName(workbook, "ENG_BI_REPOS_PATH");

                // The name's Value is fetched by late binding and cast to string before its
                // wrapping characters are stripped.
                string RootNamedRange = (String)namedRange.GetType().InvokeMember("Value", BindingFlags.GetProperty, null, namedRange, null);
                rootPath = NamedRangeToString(RootNamedRange);
            }
            else
                throw new System.Exception(string.Format(LangResource.GetResValue("PUBENG_ERRMSG_BIREPOSPATH_NAMEDRANGE_NOTEXIST", "{0} named range does not exist"),
                                                                                  "ENG_BI_REPOS_PATH"));

            if (rootPath.Length > 0)
                rootPath = WrapPath(rootPath);

            return rootPath;
        }

        /// <summary>
        /// Directive files sit in the Distribution subfolder of the repository root, and the result
        /// already ends with a backslash.
        /// </summary>
        private string GetPublishingDirectivePath(object workbook)
        {
            return GetMetaDataPath(workbook) + "Distribution\\";
        }

        //Function to check for valid email address
        private bool EmailAddressCheck(string emailAddress)
        {
            // Needs a letter first and a letter or digit just before the @, so a single character
            // before the @ fails. After the @ come at least two characters, a dot, then at least
            // two letters ending in a letter. The ^ and $ anchors make the whole string match, so
            // surrounding spaces fail, which is why the callers trim first.
            string pattern = @"^[a-zA-Z][\w\.-]*[a-zA-Z0-9]@[a-zA-Z0-9][\w\.-]*[a-zA-Z0-9]\.[a-zA-Z][a-zA-Z\.]*[a-zA-Z]$";
            Match emailAddressMatch = Regex.Match(emailAddress, pattern);
            if (emailAddressMatch.Success)
                return true;
            else
                return false;
        }

        /// <summary>
        /// Runs the full search through GetWorkbookNamedRangeByName and keeps only whether
        /// something was found.
        /// </summary>
        private Boolean DoesWorkBookNamedRangeExist(object workbook, string namedRangeName)
        {
            return GetWorkbookNamedRangeByName(workbook, namedRangeName) != null;
        }

        /// <summary>
        /// Walks the Names collection from index 1 to Count, reading each item's Name by
        /// reflection. Returns null for null or empty input and when nothing matches.
        /// </summary>
        private object GetWorkbookNamedRangeByName(object workbook, string namedRangeName)
        {
            if (string.IsNullOrEmpty(namedRangeName))
                return null;

            object wbNamedRanges = workbook.GetType().InvokeMember("Names", BindingFlags.GetProperty, null, workbook, null);
            int wbNamedRangesCount = (int)wbNamedRanges.GetType().InvokeMember("Count", BindingFlags.GetProperty, null, wbNamedRanges, null);
            for (int nname = 1; nname <= wbNamedRangesCount; nname++)
            {
                object namedRange = wbNamedRanges.GetType().InvokeMember("Item", BindingFlags.InvokeMethod, null, wbNamedRanges, new Object[] { nname });
                String nameValue = (String)namedRange.GetType().InvokeMember("Name", BindingFlags.GetProperty, null, namedRange, null);
                if (nameValue.ToUpper() == namedRangeName)
                    return namedRange;
            }

            return null;
        }

        /// <summary>
        /// Runs the same search as GetWorksheetByName, so a caller that then fetches the sheet
        /// scans all sheets twice.
        /// </summary>
        private Boolean DoesWorksheetExist(object workbook, string sheetName)
        {
            object oWorksheet = GetWorksheetByName(workbook, sheetName);
            if (oWorksheet == null)
                return false;
            else
                return true;
        }

        /// <summary>
        /// Scans worksheets 1 to Count, fetching each by passing the index to the Worksheets
        /// property, and compares names case-insensitively by upper-casing both sides. Returns null
        /// for null or empty input and when no sheet matches.
        /// </summary>
        private object GetWorksheetByName(object workbook, string sheetName)
        {
            if (string.IsNullOrEmpty(sheetName))
                return null;

            object Worksheets = workbook.GetType().InvokeMember("Worksheets", BindingFlags.GetProperty, null, workbook, null);
            int wsCount = (int)Worksheets.GetType().InvokeMember("Count", BindingFlags.GetProperty, null, Worksheets, null);
            for (int nSheet = 1; nSheet <= wsCount; nSheet++)
            {
                object thisWorksheet = workbook.GetType().InvokeMember("Worksheets", BindingFlags.GetProperty, null, workbook, new Object[] { nSheet });
                String nameValue = (String)thisWorksheet.GetType().InvokeMember("Name", BindingFlags.GetProperty, null, thisWorksheet, null);
                if (nameValue.ToUpper() == sheetName.ToUpper())
                    return thisWorksheet;
            }

            return null;
        }

        /// <summary>
        /// Accepts http, https or ftp URLs with a dotted host, an optional port and a path; the
        /// final character may not be a period, comma, parenthesis or whitespace. The Regex is
        /// built with the Compiled option anew on every call.
        /// </summary>
        public bool isValidUrl(string url)
        {
            Regex validator;
            validator = new Regex("^(http|https|ftp)\\://[a-zA-Z0-9\\-\\.]+\\.[a-zA-Z]{2,3}(:[a-zA-Z0-9]*)?/?([a-zA-Z0-9\\-\\._\\?\\,\\'/\\\\\\+&amp;%\\$#\\=~])*[^\\.\\,\\)\\(\\s]$",
                                  RegexOptions.IgnoreCase | RegexOptions.Compiled);
            return validator.IsMatch(url);
        }

        private string StripUrlHeaders(string ServerName)
        {
            return ServerName.ToLower().Replace("ftp://", "").Replace("http://", "").Replace("https://", "");
        }

        /// <summary>
        /// Cuts the name at its first slash and reports whether it did, writing the result back
        /// through the ref parameter, so host/dir becomes host and true is returned. Only the
        /// branch without a slash lower-cases the value.
        /// </summary>
        public bool DoesHostNameContainFolder(ref string ServerName)
        {
            string ModServerName = ServerName;
            if (ModServerName.Contains('/'))
            {
                ModServerName = ModServerName.Remove(ModServerName.IndexOf('/', 0));
                ServerName = ModServerName; //Return the modified ServerName back to User
                return true;
            }
            else
            {
                ModServerName = ModServerName.ToLower();
                ServerName = ModServerName; //Return the ModifiedServerName back to User
                return false;
            }
        }

        /// <summary>
        /// Returns an empty string when the workbook has no directive links; otherwise it returns
        /// the report, which is empty when every check passes. Sections appear in a fixed order:
        /// missing worksheets, badly formed addresses, directives without recipients, missing
        /// folders, unreachable FTP servers. Any exception other than one from the FTP ping reaches
        /// the caller.
        /// </summary>
        public string GetValidateDistributionInstructions(object workbook)
        {
            string sResult = "";
            // The directive folder is read from the named range here, before the try block, so a
            // missing range throws without running the finally cleanup.
            PublishingDirectivesManager WorkbookPublishingDirectivesManager = new PublishingDirectivesManager(GetPublishingDirectivePath(workbook));
            string[] WorkbookPublishingDirFileNames = new string[] { };
            List<WorksheetPublishingDirectiveLink> InvalidLinkCombinations = new List<WorksheetPublishingDirectiveLink>();
            List<PublishingDirective> DirectoryExceptions = new List<PublishingDirective>(); //List of all Directories that do not exist.
            List<KeyValuePair<PublishingDirective, string>> FTPExceptions = new List<KeyValuePair<PublishingDirective, string>>(); //List of all FTP's that are invalid; igonore user ID and Password
            List<KeyValuePair<PublishingDirective, List<string>>> EmailExceptions = new List<KeyValuePair<PublishingDirective, List<string>>>(); //List of all invalid email addresses; we will ignore if they are empty
            List<PublishingDirective> DirectivesWithZeroEmails = new List<PublishingDirective>(); //Happens when TO, CC and BCC are empty; emails will not be sent.

            try
            {
                // Get the distribution directives for the book
                WorkbookPublishingDirFileNames = WorkbookPublishingDirectivesManager.FileList();

                // Look for distribution directives which are no longer on the system
                if (WorkbookPublishingDirFileNames.GetUpperBound(0) >= 0)
                    // This is a go/no-go call used mainly to check if a metadata database reference has been erroneously assigned to the Repository root
                    new PublishingDirective(WorkbookPublishingDirFileNames[0]);

                // Loads the worksheet-to-directive links kept with the workbook; links removed
                // below are written back through this same object.
                WorkbookPublishingInfo pubInfo = new WorkbookPublishingInfo(workbook);
                if (pubInfo.PublishingDirectiveLinks.Count > 0)
                {
                    //Create a List of Publishing Directives Containing their associated Worksheets
                    List<KeyValuePair<PublishingDirective, List<object>>> PubDirectivesLinks = new List<KeyValuePair<PublishingDirective, List<object>>>();

                    // Check for worksheets which can no longer be found
                    foreach (WorksheetPublishingDirectiveLink thisLink in pubInfo.PublishingDirectiveLinks)
                    {
                        PublishingDirective PubDirective = null;
                        string PubDirectionFilePath = "";
                        // The named range is read again for every link. This path is matched
                        // against the File of each directive already loaded, and a new directive
                        // is created only when none matches.
                        PubDirectionFilePath = GetPublishingDirectivePath(workbook) + "\\" + GetDirectiveFileNameFromName(thisLink.PublishingDirectiveName);

                        //Check if the Distribution File Exist on the Shared Drive.
                        if (!File.Exists(PubDirectionFilePath))
                            throw new Exception(string.Format(LangResource.GetResValue("PUBENG_ERRMSG_DIST_DIRECTIVE_FILE_NOTEXIST", "The disribution directive file [{0}] does not exist."), PubDirectionFilePath));

                        // Linear search of the directives loaded so far for one whose File equals
                        // this path.
                        bool directiveFound = false;
                        foreach (KeyValuePair<PublishingDirective, List<object>> pkv in PubDirectivesLinks)
                        {
                            if (pkv.Key.File == PubDirectionFilePath)
                            {
                                directiveFound = true;
                                PubDirective = pkv.Key;
                                break;
                            }
                        }

                        if (!directiveFound)
                        {
                            // No match, so the directive is loaded and paired with an empty
                            // worksheet list.
                            PubDirective = new PublishingDirective(PubDirectionFilePath);
                            KeyValuePair<PublishingDirective, List<object>> newkv = new KeyValuePair<PublishingDirective, List<object>>(PubDirective, new List<object>());
                            PubDirectivesLinks.Add(newkv);
                        }

                        KeyValuePair<PublishingDirective, List<object>> kv = PubDirectivesLinks[PubDirectivesLinks.Count - 1];

                        //kv has the List<SheetObjects>
                        object objWorksheet = null;
                        //Check if worksheet Exist in Workbook before adding to the List
                        if (DoesWorksheetExist(workbook, thisLink.SheetName))
                        {
                            // The sheet object is added only if no sheet with exactly the same
                            // name is already in the list, so duplicate links do not add a sheet
                            // twice.
                            objWorksheet = GetWorksheetByName(workbook, thisLink.SheetName);
                            bool fSheetMatch = false;
                            foreach (var thisSheet in kv.Value)
                            {
                                string thisSheetName = (string)objWorksheet.GetType().InvokeMember("Name", BindingFlags.GetProperty, null, objWorksheet, null);
                                if ((string)thisSheet.GetType().InvokeMember("Name", BindingFlags.GetProperty, null, thisSheet, null) == thisSheetName)
                                {
                                    fSheetMatch = true;
                                    break;
                                }
                            }

                            if (!fSheetMatch)
                                kv.Value.Add(objWorksheet);
                        }
                        else
                        {
                            // The Worksheet is missing, notify the user of the missing worksheet
                            if (sResult == "")
                                sResult = LangResource.GetResValue("PUBENG_ERRMSG_DIST_INSTRUCTIONS_SHEET_NOTEXIST", "The following worksheet(s) do not exist or may have been deleted and have been removed from the Select Instruction(s) list:") + "\r\n";

                            // The header goes in only before the first missing sheet; each missing
                            // sheet then gets its own dash line. Removal of its link waits until
                            // after this loop, which enumerates the same collection.
                            sResult = sResult + "- " + thisLink.SheetName + "\r\n";

                            // ...and delete that link out of the table
                            InvalidLinkCombinations.Add(thisLink);
                        }
                    }

                    // Remove any invalid link combinations
                    foreach (WorksheetPublishingDirectiveLink thisInvalidLink in InvalidLinkCombinations)
                        pubInfo.PublishingDirectiveLinks.Remove(thisInvalidLink);
                    // This will save only if needed
                    pubInfo.Save();

                    //Loop through PubDirectivesLinks
                    foreach (KeyValuePair<PublishingDirective, List<object>> kv in PubDirectivesLinks)
                    {
                        // Each distinct directive is checked once, however many worksheets link to
                        // it; failures are only collected here, and the report text is built after
                        // the loop.
                        PublishingDirective PubDirective = kv.Key;

                        // ... makes sure the Directory Directive is valid...
                        if (PubDirective.DirectoryDirective.isEnabled)
                        {
                            //Check if the Directory and File Exists
                            if (!Directory.Exists(PubDirective.DirectoryDirective.Location))
                                DirectoryExceptions.Add(PubDirective);
                        }

                        // ... the FTP server is valid...
                        if (PubDirective.FTPDirective.isEnabled)
                        {
                            // Only an exception thrown by Ping.Send, such as for an unresolvable
                            // host, marks the directive as failing; the reply that Send returns is
                            // not examined.
                            try
                            {
                                Ping PingServer = new Ping();
                                // The stripped, lower-cased server is written back onto the
                                // directive object itself, so later reads of it in this run see
                                // the changed value.
                                PubDirective.FTPDirective.Server = StripUrlHeaders(PubDirective.FTPDirective.Server);
                                string HostName = PubDirective.FTPDirective.Server;
                                // HostName is cut at its first slash, so host.example/pub is
                                // pinged as host.example; both branches ping that same resulting
                                // name.
                                if (DoesHostNameContainFolder(ref HostName))
                                    PingServer.Send(HostName);
                                else
                                    PingServer.Send(HostName);
                            }
                            catch (Exception ex)
                            {
                                // The exception message is kept with its directive and shown under
                                // the directive's name in the FTP section.
                                FTPExceptions.Add(new KeyValuePair<PublishingDirective, string>(PubDirective, ex.Message));
                            }
                        }
                        // ... and that the email addresses are valid
                        // Send email to will be checked - using case sensitve token matching

                        if (PubDirective.EmaileDirective.isEnabled)
                        {
                            // To, CC and BCC each have their workbook tokens substituted by the
                            // Parser first, so it is the expanded text that gets validated.
                            Parser parser = new Parser();
                            string SkipCheckEmailAddresses = PubDirective.EmaileDirective.To;
                            string swapOutEmailCCAddresses = PubDirective.EmaileDirective.CC;
                            string swapOutEmailBCCAddresses = PubDirective.EmaileDirective.BCC;
                            string[] SplitSkipCheckEmailAddresses = new string[] { };
                            string[] SplitEmailCCAddresses = new string[] { };
                            string[] SplitEmailBCCAddresses = new string[] { };
                            List<string> InvalidEmailAddress = new List<string>();

                            //Swapout Token and email addresses
                            SkipCheckEmailAddresses = parser.SubStituteExcelValues(SkipCheckEmailAddresses, ref workbook);
                            swapOutEmailCCAddresses = parser.SubStituteExcelValues(swapOutEmailCCAddresses, ref workbook);
                            swapOutEmailBCCAddresses = parser.SubStituteExcelValues(swapOutEmailBCCAddresses, ref workbook);


                            // All three expanded fields empty means nothing would be sent; such a
                            // directive goes to its own list and has no addresses to flag.
                            if (string.IsNullOrEmpty(SkipCheckEmailAddresses) && string.IsNullOrEmpty(swapOutEmailCCAddresses) && string.IsNullOrEmpty(swapOutEmailBCCAddresses))
                                DirectivesWithZeroEmails.Add(PubDirective);

                            // ... makes sure the To Email addresses are valid...
                            if (!string.IsNullOrEmpty(SkipCheckEmailAddresses))
                            {
                                // Splits on semicolons; each piece is trimmed only for the check,
                                // and the untrimmed piece is what gets listed. A trailing
                                // semicolon yields an empty piece, which fails the pattern.
                                SplitSkipCheckEmailAddresses = Microsoft.VisualBasic.Strings.Split(SkipCheckEmailAddresses, ";", -1, Microsoft.VisualBasic.CompareMethod.Text);

                                //Validated each email address
                                foreach (string address in SplitSkipCheckEmailAddresses)
                                {
                                    if (EmailAddressCheck(Microsoft.VisualBasic.Strings.Trim(address)) == false)
                                        InvalidEmailAddress.Add(address);
                                }
                            }

                            // ... makes sure the CC Email addresses are valid...
                            if (!string.IsNullOrEmpty(swapOutEmailCCAddresses))
                            {
                                // Same split and check as for To, adding to the same list.
                                SplitEmailCCAddresses = Microsoft.VisualBasic.Strings.Split(swapOutEmailCCAddresses, ";", -1, Microsoft.VisualBasic.CompareMethod.Text);

                                //Validated each email address
                                foreach (string address in SplitEmailCCAddresses)
                                {
                                    if (EmailAddressCheck(Microsoft.VisualBasic.Strings.Trim(address)) == false)
                                        InvalidEmailAddress.Add(address);
                                }
                            }

                            // ... makes sure the BCC Email addresses are valid...
                            if (!string.IsNullOrEmpty(swapOutEmailBCCAddresses))
                            {
                                SplitEmailBCCAddresses = Microsoft.VisualBasic.Strings.Split(swapOutEmailBCCAddresses, ";", -1, Microsoft.VisualBasic.CompareMethod.Text);

                                //Validated each email address
                                foreach (string address in SplitEmailBCCAddresses)
                                {
                                    if (EmailAddressCheck(Microsoft.VisualBasic.Strings.Trim(address)) == false)
                                        InvalidEmailAddress.Add(address);
                                }
                            }

                            // One list of bad addresses per directive, covering To, CC and BCC
                            // together.
                            if (InvalidEmailAddress.Count > 0)
                                EmailExceptions.Add(new KeyValuePair<PublishingDirective, List<string>>(PubDirective, InvalidEmailAddress));
                        }
                    }


                    // Bad addresses are reported only when the configured mail server option is
                    // isExchangeOffice365; with any other option they are collected but left out
                    // of the message.
                    EmailSettings getConfigSetting = new EmailSettings("");
                    if (EmailExceptions.Count > 0 && getConfigSetting._MailServerOption == EmailSettings.MailServerOption.isExchangeOffice365)
                    {
                        if (EmailExceptions.Count > 0 && sResult != "")
                            sResult += "\r\n\r\n";

                        sResult += LangResource.GetResValue("PUBENG_ERRMSG_INVALIDEMAILADDRESS_FOR_SMTP", "Only email addresses are supported when using the 'SMTP / Exchange Server' distribution setting. \r\nThe following Distribution Instruction(s) contain incorrectly formatted email addresses:\r\n");
                        foreach (KeyValuePair<PublishingDirective, List<string>> kv in EmailExceptions)
                        {
                            // Each directive is shown by its bare name, followed by its bad
                            // addresses indented on separate lines.
                            sResult += "\r\n" + GetDirectiveNameFromFileName(kv.Key.File) + ":";

                            foreach (string invalidAddress in kv.Value)
                            {
                                sResult += "\r\n" + "     " + invalidAddress;
                            }
                        }
                    }
                    // As in each later section, a blank line separates this block from any text
                    // already present.
                    if (DirectivesWithZeroEmails.Count > 0)
                    {
                        if (sResult != "")
                            sResult += "\r\n\r\n";
                        sResult = sResult +
                                        LangResource.GetResValue("PUBENG_ERRMSG_MISSINGEMAILADDRESS_FOR_INSTRUCTION", "The following Distribution Instruction(s) have no email recipients - emails will not be sent:") + "\r\n";

                        foreach (var thisDirective in DirectivesWithZeroEmails)
                            sResult += "\r\n" + GetDirectiveNameFromFileName(thisDirective.File);
                    }
                    if (DirectoryExceptions.Count > 0)
                    {
                        if (sResult != "")
                            sResult += "\r\n\r\n";
                        sResult = sResult +
                                       LangResource.GetResValue("PUBENG_ERRMSG_FOLDERNOTEXIST_FOR_INSTRUCTION", "The File Publish folder specified in the following Distribution Instruction(s) could not be found:") + "\r\n";

                        foreach (var thisDirective in DirectoryExceptions)
                            sResult += "\r\n" + GetDirectiveNameFromFileName(thisDirective.File);
                    }
                    if (FTPExceptions.Count > 0)
                    {
                        if (sResult != "")
                            sResult += "\r\n\r\n";
                        sResult = sResult +
                                 LangResource.GetResValue("PUBENG_ERRMSG_FTPADDRESSNOTEXIST_FOR_INSTRUCTION", "The FTP remote server specified within the following Distribution Instruction(s) could not be accessed:") + "\r\n";

                        foreach (var thisDirective in FTPExceptions)
                        {
                            // Each FTP entry shows the directive name with the ping exception
                            // message on the line below.
                            sResult += "\r\n" + GetDirectiveNameFromFileName(thisDirective.Key.File) + "\r\n" + "  Error:" + thisDirective.Value;
                        }
                    }

                    // Missing worksheets alone make the result non-empty, even when every
                    // directive passes its checks.
                    return sResult;
                }
                else
                    return "";   // There are no distribution directives at all
            }
            catch (Exception)
            {
                // Rethrows with the original stack trace kept.
                throw;
            }
            finally
            {
                // Nullify data type, cleanup memory.
                try
                {
                    // Clears only this method's copy of the reference, not the caller's variable.
                    // The forced collection and wait for finalizers run on every exit, including
                    // exceptions, and any error they raise is swallowed.
                    workbook = null;
                    GC.Collect();
                    GC.WaitForPendingFinalizers();
                    GC.WaitForFullGCComplete();
                } //Destroy object
                catch (Exception)
                {
                }
            }
        }

    }
}
