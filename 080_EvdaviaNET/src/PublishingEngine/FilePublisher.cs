/*
 * Writes Excel worksheets to files in a target folder and returns the paths it wrote. With
 * DistributeSeparateDocs off and a workbook-style format (xlsx, xlsm, xls97_2000 or xlsxmht), all
 * sheets go into one file. Otherwise each visible sheet is rendered to its own file, and this is
 * the only path for html and pdf. Bytes come from the static WorkbookPublisher, whose
 * ChangeFormulaeToValues flag is set first, and EnsureDirectories builds the folder chain before
 * each write.
 */
using Evdavia.NET.Publishing;
using Evdavia.NET.Publishing.Interfaces;
using Evdavia.NET.ExcelPublishingUtilities;
using System;
using System.Collections.Generic;
using System.IO;


namespace Evdavia.NET.PublishingEngine
{
    public class FilePublisher
    {
        private DirectoryFileSaveDirective _directive;
        private List<object> _excelWorkSheets;
        public FilePublisher(DirectoryFileSaveDirective Directive, List<object> ExcelWorkSheetsList)
        {
            _directive = Directive;
            _excelWorkSheets = ExcelWorkSheetsList;
        }

        /// <summary>
        /// Save the files to disc.
        /// </summary>
        public List<string> Publish()
        {
            // Values-only is the default. Only the combined branch reads the Formulas setting, so
            // per-sheet files always have formulas replaced by values.
            WorkbookPublisher.ChangeFormulaeToValues = true; 
            byte[] b = new Byte[1000000];
            string fileExtension = ".tmp";
            string destPath = string.Empty;
            List<string> pathsList = new List<string>();

            List<object> _writesheetsList = new List<object>();

            if (!_directive.FileDetails.DistributeSeparateDocs)
            {
                if (_directive.FileDetails.Format.fileFormat == eFileFormat.xlsm || _directive.FileDetails.Format.fileFormat == eFileFormat.xlsx ||
                     _directive.FileDetails.Format.fileFormat == eFileFormat.xls97_2000 || _directive.FileDetails.Format.fileFormat == eFileFormat.xlsxmht)
                {
                if (_directive.FileDetails.Formulas != null)
                    {
                        if(_directive.FileDetails.Formulas.fileFormulas == eFileFormulas.Yes)
                            WorkbookPublisher.ChangeFormulaeToValues = false;
                        else
                            WorkbookPublisher.ChangeFormulaeToValues = true;
                    }
                    // The combined list keeps every sheet, hidden ones included; only the
                    // per-sheet loop checks visibility.
                    foreach(Microsoft.Office.Interop.Excel.Worksheet sheet in _excelWorkSheets)
                    {
                        _writesheetsList.Add(sheet);
                    }
                
                   switch (_directive.FileDetails.Format.fileFormat)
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
                    EnsureDirectories(_directive.Location);
                    // For example, Location C:\Out, FileName Report and xlsx give
                    // C:\Out\Report.xlsx. WriteAllBytes overwrites an existing file of that name.
                    destPath = _directive.Location + @"\" + _directive.FileDetails.FileName + fileExtension;
                    System.IO.File.WriteAllBytes(destPath, b);
                    pathsList.Add(destPath);
                    // Returns a one-element list and skips the per-sheet loop.
                    return pathsList;

                }

            }
            foreach (Microsoft.Office.Interop.Excel.Worksheet sheet in _excelWorkSheets)
            {
                List<object> _iterationWritesheetsList = new List<object>();
                _iterationWritesheetsList.Add(sheet);
                // Hidden sheets produce no file and no path in the result.
                if (sheet.Visible == Microsoft.Office .Interop .Excel .XlSheetVisibility .xlSheetVisible)
                {
                switch (_directive.FileDetails.Format .fileFormat)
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
                
                string worksheetName = sheet.Name;
                EnsureDirectories(_directive.Location);
                // Adds the sheet name, so sheet Sales as pdf gives C:\Out\Report_Sales.pdf.
                destPath = _directive.Location + @"\" + _directive.FileDetails.FileName + "_" + worksheetName + fileExtension;
                System.IO.File.WriteAllBytes(destPath, b);
                pathsList.Add(destPath);
                }
            }
            return pathsList;

        }

        /// <summary>
        /// Make sure that all the folders for the passed path exist, create them if they are missing.
        /// </summary>
        /// <param name="path"></param>
        private void EnsureDirectories(string path)
        {
            List<string> missingSubDirs = new List<string>();
            int cutIndex = -1;
            string cutFolder = string.Empty;
            // Walks up from the full path, stripping the last backslash segment and collecting its
            // name, until an existing folder is found or no backslash remains. For example, C:\A\B
            // with only C:\ present collects B, then A, and stops at C:. A trailing backslash
            // yields an empty segment, which is dropped.
            while (!Directory.Exists(path))
            {
                cutIndex = path.LastIndexOf(@"\");
                if (cutIndex == -1) break;
                cutFolder = path.Substring(cutIndex);
                cutFolder = cutFolder.Replace(@"\", "");
                if (cutFolder != "") missingSubDirs.Add(cutFolder);
                path = path.Remove(cutIndex);
            }

            // Re-adds the collected names in reverse order, so C:\A is created before C:\A\B.
            for (int folderIndex = missingSubDirs.Count - 1; folderIndex >= 0; folderIndex--)
            {
                path = path + @"\" + missingSubDirs[folderIndex];
                Directory.CreateDirectory(path);
            }
        }
    }
}
