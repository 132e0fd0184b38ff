/*
 * User control that edits an FTP publishing directive: server, port, user name, password and,
 * through an embedded ucFileOutput, the file details. The Directive property reads and writes
 * these controls directly, so no directive object is kept. Each get builds a new FTPDirective from
 * what is on screen.
 */
namespace Evdavia.NET.WpfUi.Publishing
{
    using System.Windows;
    using System.Windows.Controls;
    using Evdavia.NET.Publishing;
    using System.Windows.Media;

    public partial class ucFileTransfer : UserControl
    {
        /// <summary>
        /// Read into isEnabled by the Directive getter; neither the setter nor the constructor
        /// changes it.
        /// </summary>
        public bool FileTransferIsEnabled = false;

        private FTPDirective _Directive;

        /// <summary>
        /// Created with the control and placed in grdFileSave by the constructor; MucFileOut
        /// exposes this same instance.
        /// </summary>
        private  ucFileOutput _mucFileOut = new ucFileOutput();
        public FTPDirective Directive
        {
            get{
                var f = new FTPDirective();
                f.FileDetails = this._mucFileOut.FileOutputDetails;
                f.Username = this.txtUserName.Text;
                f.Server = this.txtRemoteServer.Text;
                f.Password = this.txtPassword.Password;
                f.isEnabled = this.FileTransferIsEnabled;
                int intServerPortNo = 0;
                // An empty, non-numeric, zero or negative port falls back to 21: "abc" parses to 0
                // and becomes 21, while "2121" is kept.
                int.TryParse(this.txtPortNumber.Text, out intServerPortNo);
                if(intServerPortNo <= 0) {
                    intServerPortNo = 21;
                }
                f.PortNumber = intServerPortNo;
                return f;
            }
            set
            {
                // Copies every field except isEnabled.
                this._mucFileOut.FileOutputDetails = value.FileDetails;
                this.txtUserName.Text = value.Username;
                this.txtPassword.Password =  value.Password;
                this.txtRemoteServer.Text = value.Server;
                this.txtPortNumber.Text = value.PortNumber.ToString();
             
            }
        }

        public ucFileOutput MucFileOut
        {
            get { return this._mucFileOut; }
        }
        public ucFileTransfer(FTPDirective FtpDirect)
        {
            this.InitializeComponent();

            this._mucFileOut.FileOutputDetails = FtpDirect.FileDetails;
            this._mucFileOut.HorizontalAlignment = HorizontalAlignment.Stretch;
            // Must follow InitializeComponent, which creates grdFileSave.
            this.grdFileSave.Children.Add(_mucFileOut);

            this.txtUserName.Text = FtpDirect.Username;
            this.txtPassword.Password = FtpDirect.Password;
            this.txtPortNumber.Text = FtpDirect.PortNumber.ToString();
            this.txtRemoteServer.Text = FtpDirect.Server;




            // Captions and the server watermark come from the resource lookup, with the English
            // text as fallback.
            this.label91.Content = LangResource.GetResValue("PUBLISHUI_FILETRANSFER_SERVERINFOHEADING", "Server Information");
            this.label21.Content = LangResource.GetResValue("PUBLISHUI_FILETRANSFER_REMOTESERVER", "Remote server:");
            this.tbRemoteServerWatermark.Text = LangResource.GetResValue("PUBLISHUI_FILETRANSFER_REMOTESERVEREXAMPLE", "e.g. ftp.servername.com/ftpfolder");
            this.label24.Content = LangResource.GetResValue("PUBLISHUI_FILETRANSFER_PORTNUMBER", "Port number:");
            this.label912.Content = LangResource.GetResValue("PUBLISHUI_FILETRANSFER_LOGONINFOHEADING", "Logon Information");
            this.label61.Content = LangResource.GetResValue("PUBLISHUI_FILETRANSFER_LOGONINFO_USER", "User name:");
            this.label71.Content = LangResource.GetResValue("PUBLISHUI_FILETRANSFER_LOGONINFO_PWD", "Password:");
            this.lblFileDetails.Content = LangResource.GetResValue("PUBLISHUI_FILETRANSFER_FILEDETAILSHEADING", "File Details");

           


        }

        private void UserControl_Loaded(object sender, RoutedEventArgs e)
        {
            // Puts keyboard focus on the port number once the control is loaded.
            this.txtPortNumber.Focus();
        }
    }
}
