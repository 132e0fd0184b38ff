Imports System.Windows.Threading
Imports System.Windows.Media.Animation
Imports Evdavia.UICommon.Metro
Imports Evdavia.Core.Windows
Imports Evdavia.Core
Imports Evdavia.Toolkit.Windows.Common
Imports SIAddinLib
Imports System.Windows

Partial Public Class WizardReportLayout
	Inherits System.Windows.Controls.UserControl
	Implements iMenuChild

End Class
