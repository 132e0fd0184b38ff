''' <summary>
''' Links one entity property to one database column by its column name, property name, column type,
''' relation flag and size. The SQL build providers search these maps by property name. The extended
''' form adds a display name, a length and an edit control. It passes no size, so Size stays -1, and
''' an empty descriptive name falls back to the column name.
''' </summary>
Public Class CFieldPropertyMap
	Public FieldName As String
	Public PropertyName As String
	Public FieldType As FieldTypeEnum
	Public IsRelation As Boolean
	Public Size As Long

	Public Sub New()
	End Sub

	Public Sub New(ByVal fieldName As String, ByVal propertyName As String, ByVal fieldType As FieldTypeEnum, Optional ByVal fieldSize As Long = -1, Optional ByVal isRelation As Boolean = False)
		Me.FieldName = fieldName
		Me.PropertyName = propertyName
		Me.FieldType = fieldType
		Me.IsRelation = isRelation
		Me.Size = fieldSize
	End Sub
End Class

Public Class CFieldPropertyMapExtended
	Inherits CFieldPropertyMap

	Public DescriptiveName As String
	Public FieldLength As Long
	Public EditControlType As GUIEditMethodEnum

	Public Sub New(ByVal fieldName As String, ByVal propertyName As String, ByVal fieldType As FieldTypeEnum, Optional ByVal descriptiveName As String = "", Optional ByVal fieldLength As Long = 0, Optional ByVal editControlType As GUIEditMethodEnum = GUIEditMethodEnum.eText, Optional ByVal isRelation As Boolean = False)
		MyBase.New(fieldName, propertyName, fieldType, , isRelation)

		Me.FieldLength = fieldLength
		Me.EditControlType = editControlType
		If Not descriptiveName.Length = 0 Then
			Me.DescriptiveName = descriptiveName
		Else
			Me.DescriptiveName = fieldName
		End If
	End Sub
End Class
