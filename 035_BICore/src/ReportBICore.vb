''' <summary>
''' Holds a report's descriptive data as plain public fields with no logic of its own, and Parent
''' stores a reference to an ApplicationBICore instance.
''' </summary>
Friend Class ReportBICore
   Public ID As Integer
   Public Name As String
   Public CreatedDate As Date
   Public TemplateFile As String
   Public Description As String
   Public Hidden As Boolean
   Public ModuleCode As String
   Public SystemCode As String
   Public ReportCode As String
   Public AccessLevel As Integer
   Public DocumentationFile As String
	Public ObjectFunctionalGUID As String
   Public Parent As ApplicationBICore
	Public Key As String
End Class
