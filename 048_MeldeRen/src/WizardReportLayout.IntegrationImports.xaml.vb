Imports System.Runtime.InteropServices.ComTypes
Imports System.Windows
Imports System.Windows.Controls
Imports SageAuthenticatedExperience
Imports Evdavia.NET.Integration.Excel.Base
Imports Evdavia.NET.Integration.Excel.Addin
Imports Evdavia.NET.ReportingTrees

Partial Public Class WizardReportLayout
    Inherits System.Windows.Controls.UserControl

End Class
