' Dialog for choosing one of four licence types for a company. The caller assigns the company
' through Parent_Renamed, which enables each option only when that type has licences available and
' labels it with its count. After the dialog hides, the caller reads Cancelled and Selection. Both
' buttons hide the form rather than close it, so those values stay readable afterwards.
Imports Microsoft.VisualBasic.Compatibility
Imports PLLIB

Namespace PLSERIAL
Friend Class frmSelLicType
	Public Cancelled As Boolean

	Private moCompany As PLCompany
	Private mlngSelectedLicType As PLLicence.eLicenseType
	
	
	
	Public WriteOnly Property Parent_Renamed() As PLCompany
		Set(ByVal Value As PLCompany)
			
			If Not Value Is Nothing Then
				
				moCompany = Value
				
				' Indexes 0 to 3 map to standard, PR1, web and RMNG licences, and cmdOK_Click
				' relies on the same order.
				Me.optType(0).Enabled = moCompany.AvlblStdLicCount > 0
				Me.optType(1).Enabled = moCompany.AvlblPR1LicCount > 0
				Me.optType(2).Enabled = moCompany.AvlblWebLicCount > 0
                Me.optType(3).Enabled = moCompany.AvlblRMNGLicCount > 0
				
                Me.optType(0).Text = GetLicTypeDesc(PLLicence.eLicenseType.eStdLicense) & " - (" & CStr(moCompany.AvlblStdLicCount) & " available)"
                Me.optType(1).Text = GetLicTypeDesc(PLLicence.eLicenseType.ePR1License) & " - (" & CStr(moCompany.AvlblPR1LicCount) & " available)"
                Me.optType(2).Text = GetLicTypeDesc(PLLicence.eLicenseType.ewEBLicense) & " - (" & CStr(moCompany.AvlblWebLicCount) & " available)"
                Me.optType(3).Text = GetLicTypeDesc(PLLicence.eLicenseType.eRMNGLicense) & " - (" & CStr(moCompany.AvlblRMNGLicCount) & " available)"
				
				' OK follows the company's total available count, separately from the four
				' per-type checks above.
				Me.cmdOK.Enabled = moCompany.AvlblLicCount > 0
				
			Else
				moCompany = Nothing
			End If
			
			' NoExplain is only read here, so it must be set before Parent_Renamed is assigned.
			If Me.NoExplain Then
				
                ' The form is shortened to end 200 twips below twice the OK button's height. For
                ' example, Top 3000 and Height 375 twips give 3000 + 750 + 200 = 3950 twips, which
                ' is then converted back to pixels.
                Me.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(cmdOK.Top) + (2 * VB6.PixelsToTwipsY(cmdOK.Height)) + 200)
				
			End If
			
		End Set
	End Property
	
	Public ReadOnly Property Selection() As Integer
		Get
			' This returns -1 from Load until OK succeeds, and Cancel leaves it unchanged, so
			' check Cancelled first.
			Selection = mlngSelectedLicType
		End Get
	End Property
	
    Public NoExplain As Boolean
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		
		Me.Cancelled = True
		
		Me.Hide()
		
	End Sub
	
	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		
		' If nothing is checked, the form stays open and Cancelled is left as it was.
		If Not (Me.optType(0).Checked Or Me.optType(1).Checked Or Me.optType(2).Checked Or Me.optType(3).Checked) Then
			
			MsgBox("Please select a license type", MsgBoxStyle.Information, "No Selection Made")
			
		Else
			
			' Switch returns the enum paired with the first checked option, and the check above
			' ensures one exists.
			mlngSelectedLicType = CInt(Switch(Me.optType(0).Checked, PLLicence.eLicenseType.eStdLicense, Me.optType(1).Checked, PLLicence.eLicenseType.ePR1License, Me.optType(2).Checked, PLLicence.eLicenseType.ewEBLicense, Me.optType(3).Checked, PLLicence.eLicenseType.eRMNGLicense))
			
			Me.Cancelled = False
			
			Me.Hide()
			
		End If
		
	End Sub
	
	Private Sub frmSelLicType_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		' -1 marks that no licence type has been chosen yet.
		mlngSelectedLicType = -1
		
	End Sub
End Class
End Namespace
