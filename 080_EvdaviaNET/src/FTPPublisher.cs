/*
 * Turns Excel worksheets into temporary files and uploads them to an FTP server, or uploads one
 * file that is handed in directly. The worksheet constructor renders the files at once into the
 * system temp folder and records them in _TransferFiles. The FileInfo constructor only records the
 * given file. Publish sends each recorded file with its own FTP STOR request, using the
 * directive's server, folder, port settings and credentials, and then runs a delete pass over the
 * recorded files. Rendering goes through the static WorkbookPublisher, whose
 * ChangeFormulaeToValues flag is set here before any stream call.
 */
using Evdavia.NET.Publishing;
using Evdavia.NET.Publishing.Interfaces;
using Evdavia.NET.ExcelPublishingUtilities;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using System.Windows.Forms;
using System.IO;
using Application = Microsoft.Office.Interop.Excel.Application;
using Path = System.IO.Path;


namespace Evdavia.NET
{
    public class FTPPublisher
    {
        private FTPDirective _directive;
        /// <summary>
        /// Worksheet objects, cast to interop Worksheet when rendered; only the rendering
        /// constructor uses them.
        /// </summary>
        private List<object> _ExcelWorkSheets;
        /// <summary>
        /// Files to upload, filled by either constructor and read by Publish in insertion order.
        /// </summary>
        private List<FileInfo> _TransferFiles = new List<FileInfo>();

        public FTPPublisher(FTPDirective Directive, List<object> ExcelWorkSheetsList)
        {
            _directive = Directive;
            _ExcelWorkSheets = ExcelWorkSheetsList;
            // Rendering happens inside the constructor, so the temp files are on disk before
            // Publish is called and stay there if it never is.
            ConvertWorkSheetIntoFile();
        }

        /// <summary>
        /// Skips rendering: the given file is uploaded as it is, and ChangeFormulaeToValues is left
        /// untouched.
        /// </summary>
        public FTPPublisher(FTPDirective Directive, FileInfo transferFile)
        {
            _directive = Directive;
            _TransferFiles.Add(transferFile);
        }

        /// <summary>
        /// Chooses between one combined file and one file per visible sheet. Combined output
        /// applies only when DistributeSeparateDocs is false and the format is xlsx, xlsm,
        /// xls97_2000 or xlsxmht. Html and pdf always fall through to the per-sheet loop.
        /// </summary>
        private void ConvertWorkSheetIntoFile()
        {
            // Values-only is the default. Only the combined branch can switch it to keep formulas,
            // so per-sheet output always has formulas replaced by values.
            WorkbookPublisher.ChangeFormulaeToValues = true;
            byte[] b = new Byte[1000000];
            string fileExtension = ".tmp";
            List<object> _writesheetsList = new List<object>();
           
            // The cast in this foreach throws if any element is not an interop Worksheet.
            foreach(Microsoft.Office.Interop.Excel.Worksheet sheet in _ExcelWorkSheets)
            {
                _writesheetsList.Add(sheet);
            }
            if (!_directive.FileDetails.DistributeSeparateDocs)
            {
                if (_directive.FileDetails.Format .fileFormat == eFileFormat.xlsx || _directive.FileDetails.Format .fileFormat == eFileFormat.xlsm ||
                 _directive.FileDetails.Format .fileFormat == eFileFormat.xls97_2000 || _directive.FileDetails.Format .fileFormat == eFileFormat.xlsxmht)
                {
                    // A null Formulas setting leaves the values-only default in place.
                    if (_directive.FileDetails.Formulas != null)
                    {
                        if (_directive.FileDetails.Formulas .fileFormulas == eFileFormulas.Yes)
                            WorkbookPublisher.ChangeFormulaeToValues = false;
                        else
                            WorkbookPublisher.ChangeFormulaeToValues = true;
                    }
                       // xlsm and xlsx take the same XLSX stream and both get the .xlsx extension.
                       switch (_directive.FileDetails.Format .fileFormat)
                    {
                        case eFileFormat.xlsm:
                            {
                                b = WorkbookPublisher.GetXLSXStream(_writesheetsList);
                                fileExtension = ".xlsx";
                                break;
                            }
                        case eFileFormat.xlsx:
                            {
                                b = WorkbookPublisher.GetXLSXStream(_writesheetsList);
                                fileExtension = ".xlsx";
                                break;
                            }
                        case eFileFormat.xls97_2000:
                            {
                                b = WorkbookPublisher.GetXLSStream(_writesheetsList);
                                fileExtension = ".xls";
                                break;
                            }
                        case eFileFormat.xlsxmht:
                            {
                                b = WorkbookPublisher.GetMHTStream(_writesheetsList);
                                fileExtension = ".mht";
                                break;
                            }
                    }
                    string folder = Path.GetTempPath();
                    string filePath = string.Empty;
                    string fileName = string.Empty;
                    filePath = folder + @"\";
                    fileName = _directive.FileDetails.FileName + "_" + DateTime.Now.ToFileTime().ToString().Replace("/", "_") + "_" + fileExtension;
                    System.IO.File.WriteAllBytes(filePath + fileName, b);
                    _TransferFiles .Add(new FileInfo(filePath + fileName));
                    // Returning here skips the per-sheet loop, so the combined file is the only
                    // one queued.
                    return;
                }
            }

            // Per-sheet path: hidden and very hidden sheets are skipped, and each visible sheet is
            // rendered alone in a one-element list.
            foreach (Microsoft.Office.Interop.Excel.Worksheet sheet in _ExcelWorkSheets)
            {
                if (sheet.Visible == Microsoft.Office .Interop .Excel .XlSheetVisibility .xlSheetVisible)
                {
                    List<object> _iterationWritesheetsList = new List<object>();
                    _iterationWritesheetsList.Add(sheet); 
                    switch (_directive.FileDetails.Format.fileFormat)
                    {
                        case eFileFormat.xlsm:
                            {
                                b = WorkbookPublisher.GetXLSXStream(_iterationWritesheetsList);
                                fileExtension = ".xlsx";
                                break;
                            }
                        case eFileFormat.xlsx:
                            {
                                b = WorkbookPublisher.GetXLSXStream(_iterationWritesheetsList);
                                fileExtension = ".xlsx";
                                break;
                            }
                        case eFileFormat.xls97_2000:
                            {
                                b = WorkbookPublisher.GetXLSStream(_iterationWritesheetsList);
                                fileExtension = ".xls";
                                break;
                            }
                        case eFileFormat.html:
                            {
                                // The HTML and PDF renderers take the single sheet instead of a
                                // list.
                                b = WorkbookPublisher.GetHTMLStream(sheet);
                                fileExtension = ".html";
                                break;
                            }
                        case eFileFormat.xlsxmht:
                            {
                                b = WorkbookPublisher.GetMHTStream(_iterationWritesheetsList);
                                fileExtension = ".mht";
                                break;
                            }
                        case eFileFormat.pdf:
                            {
                                b = WorkbookPublisher.GetPDFStream(sheet);
                                fileExtension = ".pdf";
                                break;
                            }
                    }
                    string folder = Path.GetTempPath();
                    string filePath = string.Empty;
                    string fileName = string.Empty;
                    string worksheetName = sheet.Name;
                    filePath = folder + @"\";
                    // Adds the sheet name, so sheet Sales as pdf gives Report_Sales_<ticks>_.pdf
                    // and sheets from one run are told apart by name.
                    fileName = _directive.FileDetails.FileName + "_" + worksheetName + "_" + DateTime.Now.ToFileTime().ToString().Replace("/", "_") + "_" + fileExtension;
                    System.IO.File.WriteAllBytes(filePath + fileName, b);
                    _TransferFiles .Add(new FileInfo(filePath + fileName));
                }
            }
        }

        /// <summary>
        /// Upload the files via FTP.
        /// </summary>
        public void Publish()
        {

            FileOutput fileDetails = _directive.FileDetails;

            string ftpFolder = _directive.Folder;
            string ftpServer = _directive.Server;
            string ftpUserName = _directive.Username;
            string ftpUserPassword = _directive.Password;
            int ftpPortNumber = _directive.PortNumber;

            // Each file gets its own request. A failure on any file is rethrown out of Publish, so
            // the remaining files are not sent and the delete pass is not reached.
            foreach (FileInfo file in _TransferFiles)
            {
                string fileToSendFullPath = string.Empty;
               
                FtpWebRequest reqFTP;
                if (ftpFolder != "" && ftpFolder != null)
                {
                    fileToSendFullPath = (ftpServer.ToLower().Contains("ftp://") ? ftpServer : "ftp://" + ftpServer) + "/" + ftpFolder + "/" + file.Name;
                    reqFTP = (FtpWebRequest)FtpWebRequest.Create(new Uri(fileToSendFullPath));
                }
                else
                {
                    // Without a folder, the file goes to the server root, or to whatever path the
                    // server string already carries.
                    if (ftpServer.ToLower().Contains("ftp://"))
                    {
                        fileToSendFullPath = ftpServer + "/" + file.Name;
                    }
                    else
                    {
                        fileToSendFullPath = "ftp://" + ftpServer + "/" + file.Name;
                    }
                    reqFTP = (FtpWebRequest)FtpWebRequest.Create(new Uri(fileToSendFullPath));
                }
                reqFTP.Credentials = new NetworkCredential(ftpUserName,
                                                 ftpUserPassword);
                // KeepAlive false closes the control connection after this upload. UseBinary sends
                // the bytes unchanged, and ContentLength announces the full file size.
                reqFTP.KeepAlive = false;
                reqFTP.Method = "STOR";
                reqFTP.UseBinary = true;
                reqFTP.ContentLength = file.Length;
                // Copies in 2048-byte chunks until Read returns 0 at the end of the file.
                int buffLength = 2048;
                byte[] buff = new byte[buffLength];
                int contentLen;
                FileStream fs = file.OpenRead();

                try
                {
                    Stream strm = reqFTP.GetRequestStream();
                    contentLen = fs.Read(buff, 0, buffLength);

                    while (contentLen != 0)
                    {
                        strm.Write(buff, 0, contentLen);
                        contentLen = fs.Read(buff, 0, buffLength);
                    }
                    strm.Close();
                    fs.Close();
                }
                catch (Exception e)
                {
                    throw e;
                }
            }
            // Runs only after every upload has finished without an exception.
            foreach (FileInfo file in _TransferFiles)
            {
                if (System.IO.File.Exists(file.Name))
                {
                    System.IO.File.Delete(file.FullName);
                }
            }
        }
    }
}
