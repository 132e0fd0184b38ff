''' <summary>
''' Marks an entity class whose inserts and updates are written, column by column, to the
''' dataentityaudit table (CDataEntity.IsAuditable).
''' </summary>
<AttributeUsage(AttributeTargets.Class, Inherited:=True)>
Public Class ALAuditableDataEntityAttribute
	Inherits Attribute
End Class

''' <summary>
''' Marks a read-only property whose value is still written to its column by updates and inserts.
''' </summary>
<AttributeUsage(AttributeTargets.Property, Inherited:=True)>
Public Class ALWriteReadOnlyPropToDBAttribute
	Inherits Attribute
End Class

''' <summary>
''' Marks a property that is read back from the database after an insert, for columns the
''' database fills itself.
''' </summary>
<AttributeUsage(AttributeTargets.Property, Inherited:=True)>
Public Class ALRefreshDataEntityPropertyAfterInsertAttribute
	Inherits Attribute
End Class

''' <summary>
''' Marks an entity class that an editor may show, under the given caption.
''' </summary>
<AttributeUsage(AttributeTargets.Class, Inherited:=True)>
Public Class ALGUIEditableDataEntityAttribute
	Inherits Attribute

	Private mstrCaption As String

	Public Sub New(ByVal caption As String)
		mstrCaption = caption
	End Sub

	Public ReadOnly Property Caption() As String
		Get
			Return mstrCaption
		End Get
	End Property
End Class
