using System.Drawing;

namespace RenteTo.ReportConversion.Properties {
    /// <summary>
    /// The wizard's texts and pictures. A text is a heading, a blank line, then the body; "\n"
    /// breaks a line and "&amp;" marks the letter to underline. The pictures are blank.
    /// </summary>
    internal static class Resources {
        internal static string WelcomeText {
            get { return "Welcome to the Crystal Reports Conversion Wizard\\n\\nThis wizard finds the reports that have not yet been converted to the current version and converts them to its new database layout.\\n\\nA backup of each report is made before it is converted, and a log of the conversion can be saved at the end.\\n\\nClick &Next to continue."; }
        }

        internal static string SelectReportsPanelCaption {
            get { return "Select Reports\\n\\nEnter where the data is and where the reports are, search, and check the reports to convert."; }
        }

        internal static string ConvertText {
            get { return "Ready to Convert\\n\\nThe checked reports will now be converted. Each report is first copied to a backup file whose name ends in \"_\" (for example Sales.rp_).\\n\\nClick &Finish to start the conversion."; }
        }

        internal static string ConvertingReportsPanelSmallCaption {
            get { return "Converting Reports\\n\\nPlease wait while the reports are converted."; }
        }

        internal static string ConversionDone {
            get { return "Conversion Done\\n\\nThe reports have been converted. Click &Save to keep the log of the conversion."; }
        }

        internal static Bitmap SmallTopRightBitmap {
            get { return new Bitmap(55, 55); }
        }

        internal static Bitmap BigLeftSideBitmap {
            get { return new Bitmap(163, 313); }
        }
    }
}
