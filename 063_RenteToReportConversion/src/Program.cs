using System;
using System.Windows.Forms;

namespace RenteTo.ReportConversion {
    static class Program {
        [STAThread]
        static void Main() {
            Application.EnableVisualStyles();
            Application.Run(new mainForm());
        }
    }
}
